' Runs a Windows Forms uninstaller whose entry point shows this form. The uninstall button asks
' for confirmation and requires a manifest XML file in the system32 folder. UnInstallFiles walks
' that manifest to delete folders and files, unregister components with regsvr32 and drop the
' current-user settings key. The handler then removes the shortcuts and the program folder and
' deletes the Add/Remove Programs entry. Folder locations come from GetFolderPath, and each action
' is echoed into lbMessage.
Option Strict Off
Option Explicit On 
Imports System
Imports System.IO
Imports System.Xml
Imports System.Resources
Imports Microsoft.Win32
Imports System.Data.SqlClient
Partial Public Class frmUninstaller

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its UI; Run blocks until the form closes
    ''' or Application.Exit is called.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmUninstaller())
    End Sub
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        If MsgBox("Do you want to exit the uninstallation?", MsgBoxStyle.YesNo, "Live DDM Installer") = MsgBoxResult.Yes Then
            Application.Exit()
        End If
    End Sub

    Private Sub btUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUninstall.Click
        Dim intLoc As Integer
        Dim sdr As String
        ' Stays "0", so manifest entries with UpdateID "3" are never acted on from this handler.
        Dim sServerOrWS As String = "0"
        ' Same drive derivation as GetFolderPath: "C:\Windows\System32" gives intLoc 3 and sdr
        ' "C:\", with the SystemDrive variable as the fallback.
        intLoc = InStr(Environment.SystemDirectory.Trim, "\")
        sdr = Mid(Environment.SystemDirectory.Trim, 1, intLoc)
        If sdr = "" Then sdr = Environment.GetEnvironmentVariable("SystemDrive") & "\"
        ' From here a failing statement is skipped and the next one runs, so one undeletable
        ' shortcut or folder does not stop the rest; Err keeps the failure.
        On Error Resume Next
        If MsgBox("Are you sure to remove all LiveDDM files and Registries", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then


            ' GetFolderPath("SYSTEM32") joins the drive, the system folder name and SYSTEM32, e.g.
            ' "C:\Windows\SYSTEM32\"; without the manifest nothing is removed.
            If Not System.IO.File.Exists(GetFolderPath("SYSTEM32") + "\liveddmupdateinfo4uninstall.xml") Then

                MsgBox("Can not continue to uninstall because there is no Uninstall XML file")
                ' Exit only asks the message loop to stop; the Else branch is skipped, so the
                ' handler returns without deleting anything.
                Application.Exit()
            Else
                ' Runs first, while the manifest still lists what to remove; it catches and shows
                ' its own errors, so they do not reach Err.
                UnInstallFiles(GetFolderPath("SYSTEM32"), "liveddmupdateinfo4uninstall.xml", sServerOrWS)
                If System.IO.Directory.Exists(sdr + "Documents and Settings\All Users\Start Menu\programs\LiveDDM") Then
                    lbMessage.Items.Add("Delete the start Menu shortcuts")
                    System.IO.Directory.Delete(sdr + "Documents and Settings\All Users\Start Menu\programs\LiveDDM", True)
                End If
                If System.IO.File.Exists(sdr + "Documents and Settings\All Users\desktop\liveddm.lnk") Then
                    lbMessage.Items.Add("Delete the Shortcut on the desktop")
                    System.IO.File.Delete(sdr + "Documents and Settings\All Users\desktop\liveddm.lnk")
                End If
                If System.IO.Directory.Exists(sdr + "program files\liveddm") Then
                    System.IO.Directory.Delete(sdr + "program files\liveddm", True)
                End If
                ' A step above that failed left its error in Err.
                Dim sFailed As String = Err.Description
                ' Called after sFailed is taken and reports its own errors, so the final message
                ' reflects only the file and folder steps.
                Call DeleteAddRemoveLiveDDM()
                If sFailed = "" Then
                    MsgBox("Uninstall all LiveDDM files and registry keys!")
                Else
                    MsgBox(sFailed)
                End If
            End If
        End If

    End Sub

    Private Sub DeleteAddRemoveLiveDDM()
        Try
            ' Opened only to test existence and closed before DeleteSubKeyTree removes the entry
            ' with its subkeys; changing the local-machine hive needs administrator rights.
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM", True)

            If Not regKey Is Nothing Then
                regKey.Close()
                Registry.LocalMachine.DeleteSubKeyTree("software\microsoft\windows\currentversion\uninstall\LiveDDM")
            End If


        Catch ex As Exception

            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each element with a FileName attribute is one entry, and UpdateID picks the action. "0"
    ''' deletes the folder tree named by Directory, "1" unregisters and deletes a file, and "3" does
    ''' the same only when _ServerorWS is "1". Other values are ignored. Directory is a key for
    ''' GetFolderPath, not a path.
    ''' </summary>
    Public Sub UnInstallFiles(ByVal _xmlFilePath As String, ByVal _xmlFileName As String, ByVal _ServerorWS As String)

        Dim myXmlTextReader As XmlTextReader
        Dim registerKey As clsRegistery
        Dim _directory As String
        Dim _fileName As String
        Dim _registerFlag As Boolean
        Dim _SystemFolderFlag As Boolean
        Dim _UpdateID As String
        Try
            'Do not use validation=XMLValidation.ValidateSchema on the XmlTextReader
            myXmlTextReader = New XmlTextReader(_xmlFilePath.Trim & "\" & _xmlFileName.Trim)
            ' No external DTDs or entities are fetched while the manifest is read.
            myXmlTextReader.XmlResolver = Nothing
            registerKey = New clsRegistery()
            myXmlTextReader.WhitespaceHandling = WhitespaceHandling.None
            While myXmlTextReader.Read
                ' Skips declarations, comments and other non-content nodes so that GetAttribute
                ' looks at an element.
                myXmlTextReader.MoveToContent()
                If myXmlTextReader.GetAttribute("FileName") Is Nothing = False Then
                    _UpdateID = myXmlTextReader.GetAttribute("UpdateID")
                    _fileName = myXmlTextReader.GetAttribute("FileName")
                    _directory = myXmlTextReader.GetAttribute("Directory")
                    ' With Option Strict Off the attribute text is converted to Boolean at run
                    ' time: "True" or a nonzero number gives True, and a missing attribute gives
                    ' False.
                    _registerFlag = myXmlTextReader.GetAttribute("c4")
                    _SystemFolderFlag = myXmlTextReader.GetAttribute("c5")

                    ' Lets the form repaint and show the lbMessage lines while a long manifest is
                    ' processed.
                    System.Windows.Forms.Application.DoEvents()
                    Select Case _UpdateID
                        'delete directory
                        Case "0"
                            ' An unknown Directory key makes GetFolderPath return "", so such an
                            ' entry is skipped.
                            If GetFolderPath(_directory) <> "" Then
                                If System.IO.Directory.Exists(GetFolderPath(_directory)) = True Then
                                    lbMessage.Items.Add("Delete directory:" & GetFolderPath(_directory))
                                    System.IO.Directory.Delete(GetFolderPath(_directory), True)
                                End If
                            End If
                            'delete file except system32 file
                        Case "1"
                            ' A set system-folder flag means the file is neither unregistered nor
                            ' deleted.
                            If System.IO.File.Exists(GetFolderPath(_directory) + _fileName) = True Then
                                'Unregister dll,ocx
                                If _registerFlag = True And _SystemFolderFlag = False Then
                                    If System.IO.File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") Then
                                        lbMessage.Items.Add("Remove the registry:" & _fileName)
                                        ' Shell waits for regsvr32 to end, so the file is
                                        ' deleted only after it is unregistered. -u
                                        ' unregisters and -s suppresses its dialogs.
                                        Shell(Environment.SystemDirectory.Trim & "\regsvr32.exe """ & GetFolderPath(_directory) & _fileName & """ -s -u", AppWinStyle.Hide, True)
                                    End If

                                End If
                                'delete file
                                If _SystemFolderFlag = False Then
                                    lbMessage.Items.Add("Delete the File:" & _fileName)
                                    System.IO.File.Delete(GetFolderPath(_directory) + _fileName)
                                End If

                            End If
                            'delete file only on server
                        Case "3"
                            'delete dll only
                            If _ServerorWS = "1" Then
                                ' Here unregistration and deletion both sit under the
                                ' register-flag check, so only registered files outside the system
                                ' folder are removed.
                                If System.IO.File.Exists(GetFolderPath(_directory) + _fileName) = True Then
                                    'Unregister dll,ocx
                                    If _registerFlag = True And _SystemFolderFlag = False Then
                                        If System.IO.File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") Then
                                            lbMessage.Items.Add("Remove the registry:" & _fileName)
                                            Shell(Environment.SystemDirectory.Trim & "\regsvr32.exe """ & GetFolderPath(_directory) & _fileName & """ -s -u", AppWinStyle.Hide, True)
                                        End If
                                        'delete file
                                        If _SystemFolderFlag = False Then
                                            lbMessage.Items.Add("Delete the File:" & _fileName)
                                            System.IO.File.Delete(GetFolderPath(_directory) + _fileName)
                                        End If
                                    End If
                                End If
                            End If
                        Case Else : Exit Select
                    End Select
                End If
                myXmlTextReader.MoveToNextAttribute()
            End While
            'delete all other registry subkey
            registerKey.RegisterPath = "software\VB and VBA program Settings\liveddm"
            ' This is the key where VB's SaveSetting stores values, and it is deleted once after
            ' all entries. If it is absent, the exception goes to the Catch.
            registerKey.DeleteRegisterKeyTree()


        Catch ex As Exception

            ' Any failure ends the loop early and is shown here, including a missing settings key;
            ' the remaining entries are not processed.
            MsgBox(ex.Message)

        Finally
            ' The list is closed also when an entry or the key deletion failed.
            If myXmlTextReader IsNot Nothing Then myXmlTextReader.Close()
        End Try

    End Sub

End Class
