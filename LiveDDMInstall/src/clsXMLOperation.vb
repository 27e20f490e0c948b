' Installs files and settings from an XML list. It first makes sure the registry path for liveDDM
' Settings exists, then walks each element that has a FileName attribute and acts on its UpdateID.
' Callers set XMLFilePath, XMLFileName and ServerOrWS before calling RegisterApplicationKey,
' because the list path, the copy source folder and the UpdateID 3 branch all read them. Folder
' creation, file copies, regsvr32 runs and registry writes happen in document order. A failure
' stops the walk and leaves the steps already done in place.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Math
Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Public Class clsXMLOperation

    Private _XMLFilePath As String
    Private _XMLFileName As String
    Private _ServerorWS As String

    ''' <summary>
    ''' The property is typed Object but stored in a String field, so with Option Strict Off the
    ''' assigned value is converted to text. Only the text "1" enables UpdateID 3 entries.
    ''' </summary>
    Public Property ServerOrWS() As Object
        Get
            Return _ServerorWS
        End Get
        Set(ByVal Value As Object)
            _ServerorWS = Value
        End Set
    End Property

    Public Property XMLFileName() As Object
        Get
            Return _XMLFileName
        End Get
        Set(ByVal Value As Object)
            _XMLFileName = Value
        End Set
    End Property

    Public Property XMLFilePath() As Object
        Get
            Return _XMLFilePath
        End Get
        Set(ByVal Value As Object)
            _XMLFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' The registry checks run before the XML walk, so the Settings key exists before any UpdateID
    ''' 2 entry writes to it.
    ''' </summary>
    Public Sub RegisterApplicationKey()
        Dim _UpdateXMLTag As XmlTextReader
        Try
            ' The list is read from the folder given in XMLFilePath, and files listed in it are
            ' copied from that same folder.
            _UpdateXMLTag = New XmlTextReader(_XMLFilePath.Trim + "\" + _XMLFileName.Trim)
            ' With no resolver, external DTDs and entities named in the list are not fetched.
            _UpdateXMLTag.XmlResolver = Nothing

            Dim _RegisteryForSection As New clsRegistery
            _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings"
            ' Each level is checked and, where the read gives "None", created under its parent.
            ' The three blocks must run in this order because each new key needs its parent to
            ' exist.
            If _RegisteryForSection.ReadRegisterKeyValue = "None" Then
                _RegisteryForSection.RegisterPath = "software"
                _RegisteryForSection.RegisterKey = "VB and VBA Program Settings"
                _RegisteryForSection.CreateSubRegisterKey()
            End If

            _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings\liveDDM"
            If _RegisteryForSection.ReadRegisterKeyValue = "None" Then
                _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings"
                _RegisteryForSection.RegisterKey = "liveDDM"
                _RegisteryForSection.CreateSubRegisterKey()
            End If

            _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings\liveDDM\Settings"
            If _RegisteryForSection.ReadRegisterKeyValue = "None" Then
                _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings\liveDDM"
                _RegisteryForSection.RegisterKey = "Settings"
                _RegisteryForSection.CreateSubRegisterKey()
            End If

            ' The path is reset because a creation block above may have left it at the parent key,
            ' while UpdateID 2 writes need it at Settings.
            _RegisteryForSection.RegisterPath = "software\VB and VBA Program Settings\liveDDM\Settings"
            _UpdateXMLTag.WhitespaceHandling = WhitespaceHandling.None
            While _UpdateXMLTag.Read
                ' This skips declarations, comments and processing instructions, so the attributes
                ' are read from an element.
                _UpdateXMLTag.MoveToContent()
                ' Elements without a FileName attribute are ignored, whatever other attributes
                ' they carry.
                If _UpdateXMLTag.GetAttribute("FileName") IsNot Nothing Then
                    Dim _UpdateFlag As String
                    Dim _FileName As String
                    Dim _FilePath As String
                    Dim _registerFlag As Boolean
                    Dim _SystemFolderFlag As Boolean
                    _UpdateFlag = _UpdateXMLTag.GetAttribute("UpdateID")
                    _FileName = _UpdateXMLTag.GetAttribute("FileName")
                    _FilePath = _UpdateXMLTag.GetAttribute("Directory")
                    ' This is a late-bound conversion from attribute text to Boolean. Text that
                    ' does not convert throws, which ends the whole walk through the Catch.
                    _registerFlag = _UpdateXMLTag.GetAttribute("c4")
                    _SystemFolderFlag = _UpdateXMLTag.GetAttribute("c5")

                    ' Any UpdateID other than 0 to 3, including a missing one, does nothing for
                    ' that element.
                    Select Case _UpdateFlag
                        Case "0"
                            ' An empty folder result skips folder creation.
                            If clsCommon.GetFolderPath(_FilePath) <> "" Then
                                If Not System.IO.Directory.Exists(clsCommon.GetFolderPath(_FilePath)) Then
                                    System.IO.Directory.CreateDirectory(clsCommon.GetFolderPath(_FilePath))
                                End If
                            End If
                        Case "1"
                            ' The file name is appended directly to the folder result, with no
                            ' separator added. For example, an existing target with c5 True is
                            ' left untouched, while a missing target is copied whatever c5 is.
                            If System.IO.File.Exists(clsCommon.GetFolderPath(_FilePath) + _FileName) Then
                                If _SystemFolderFlag = False Then
                                    System.IO.File.Delete(clsCommon.GetFolderPath(_FilePath) + _FileName)
                                    System.IO.File.Copy(_XMLFilePath + "\" + _FileName, clsCommon.GetFolderPath(_FilePath) + _FileName)
                                End If
                            Else
                                System.IO.File.Copy(_XMLFilePath + "\" + _FileName, clsCommon.GetFolderPath(_FilePath) + _FileName)
                            End If
                            ' Registration needs c4 True and c5 False. An existing file kept
                            ' because of c5 is therefore never re-registered.
                            If _registerFlag = True And _SystemFolderFlag = False Then
                                If System.IO.File.Exists(System.Environment.SystemDirectory.Trim + "\regsvr32.exe") Then
                                    ' The file is unregistered and then registered again, with no
                                    ' dialogs. The unregister run is waited for, so the register
                                    ' run comes after it; the register run is not waited for.
                                    Shell(System.Environment.SystemDirectory.Trim + "\regsvr32.exe """ + clsCommon.GetFolderPath(_FilePath) + _FileName + """ -s -u", _
                                                AppWinStyle.Hide, True)
                                    Shell(System.Environment.SystemDirectory.Trim + "\regsvr32.exe """ + clsCommon.GetFolderPath(_FilePath) + _FileName + """ -s ", _
                                                    AppWinStyle.Hide, False)
                                End If
                            End If
                        Case "2"
                            ' FileName becomes the value name and Directory the value data under
                            ' Settings. It is written only when the read gives Nothing, so a value
                            ' that reads back is left unchanged.
                            _RegisteryForSection.RegisterKey = _FileName
                            _RegisteryForSection.RegisterKeyValue = _FilePath
                            If _RegisteryForSection.ReadRegisterKeyValue() Is Nothing Then
                                _RegisteryForSection.WriteRegisterKeyValue()
                            End If
                        Case "3"
                            ' Any ServerOrWS other than "1", including Nothing, skips the entry
                            ' entirely.
                            If _ServerorWS = "1" Then
                                If System.IO.File.Exists(clsCommon.GetFolderPath(_FilePath) + _FileName) Then
                                    If _SystemFolderFlag = False Then
                                        System.IO.File.Delete(clsCommon.GetFolderPath(_FilePath) + _FileName)
                                        System.IO.File.Copy(_XMLFilePath + "\" + _FileName, clsCommon.GetFolderPath(_FilePath) + _FileName)
                                    End If
                                Else
                                    System.IO.File.Copy(_XMLFilePath + "\" + _FileName, clsCommon.GetFolderPath(_FilePath) + _FileName)
                                End If
                                If _registerFlag = True And _SystemFolderFlag = False Then
                                    If System.IO.File.Exists(System.Environment.SystemDirectory.Trim + "\regsvr32.exe") Then
                                        ' This uses the same unregister-then-register sequence as
                                        ' UpdateID 1, waiting only for the unregister run.
                                        Shell(System.Environment.SystemDirectory.Trim + "\regsvr32.exe """ + clsCommon.GetFolderPath(_FilePath) + _FileName + """ -s -u", _
                                                AppWinStyle.Hide, True)
                                        Shell(System.Environment.SystemDirectory.Trim + "\regsvr32.exe """ + clsCommon.GetFolderPath(_FilePath) + _FileName + """ -s ", _
                                                        AppWinStyle.Hide, False)
                                    End If
                                End If
                            End If
                    End Select
                End If
                _UpdateXMLTag.MoveToNextAttribute()
            End While
        Catch ex As Exception
            ' Any failure, such as a missing source file or a failed copy, reaches callers as an
            ' ArgumentException carrying only the message. The original exception type and stack
            ' trace are lost.
            Throw New ArgumentException(ex.Message)
        Finally
            ' The reader stays Nothing if the path expression or the constructor threw, so it is
            ' closed only when it was created.
            If _UpdateXMLTag IsNot Nothing Then _UpdateXMLTag.Close()
        End Try
    End Sub
End Class
