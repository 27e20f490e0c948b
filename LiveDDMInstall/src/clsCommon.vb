' Holds shared installer state and helpers: public fields keep connection strings, paths, edition
' flags and the sLiveDDMBZ failure flag, which this module and clsDBAccess set when an operation
' fails. GetRegisterValue reads key/value lines from install.ini under varStartPath, so
' varStartPath must be assigned before it is called. GetFolderPath turns a folder keyword into an
' absolute path on the system drive. RegisteryLiveDDM uses clsRegistery to build the application's
' settings keys under HKEY_CURRENT_USER, creating each parent before its child. The two lookup
' functions rethrow any error as ArgumentException carrying only the original message.
Imports System.IO
Module clsCommon
    Public strInstanceName As String
    Public strPWD As String
    Public connStr As String = "uid=updater;pwd=<password>;database=liveddmupdatewizard;Data source=updates.example,6970"
    Public connStrMaster As String
    Public connStrLiveDDM As String
    Public sInstallSQL As Boolean
    Public varChart As Boolean
    ''' <summary>
    ''' Failure flag set True by RegisteryLiveDDM, and by each clsDBAccess query method on a caught
    ''' SqlException, so callers can check afterwards whether any step failed.
    ''' </summary>
    Public sLiveDDMBZ As Boolean
    Public varExpiryDate As Date
    Public varAuthDate As Date
    Public varProfessional As Boolean
    Public varUpdatesPath As String
    Public Const conChart As String = "LiveChartTools"
    Public Const conProfessional As String = "Professional"
    Public varStartPath As String
    ''' <summary>
    ''' Compares the first seven characters of each trimmed line with the trimmed key and returns
    ''' the rest of the first matching line from the eighth character, trimmed: key "SERVER=" and
    ''' line "SERVER= db01 " give "db01". Because the width is fixed at seven, a shorter key matches
    ''' only a line equal to it (giving "") and a longer key never matches; with no match the
    ''' function ends without Return and yields Nothing.
    ''' </summary>
    Public Function GetRegisterValue(ByVal strKey As String) As String
        Dim strCurr As String
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(varStartPath + "\commonfiles\install.ini")
            Do While objReader.Peek() <> -1
                strCurr = Trim(objReader.ReadLine())
                If Mid(strCurr, 1, 7) = Trim(strKey) Then
                    Return Trim(Mid(strCurr, 8))
                End If
            Loop
        Catch ex As Exception
            ' Any failure, including a missing ini file, reaches the caller as ArgumentException;
            ' the Finally still closes the reader if it was opened.
            Throw New ArgumentException(ex.Message)
        Finally
            If objReader IsNot Nothing Then
                objReader.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Maps a folder keyword, compared case-insensitively, to an absolute path ending in a
    ''' backslash, built from the drive and Windows folder parsed out of
    ''' Environment.SystemDirectory; an unknown keyword returns an empty string rather than failing.
    ''' </summary>
    Public Function GetFolderPath(ByVal path As String) As String
        Dim iPos As Integer
        Dim iNext As Integer
        Dim sSystemDrive As Object = "c:\"
        Dim strOSFolder As String
        Dim sFolderPath As String = ""
        strOSFolder = ""
        Try
            ' InStr is 1-based, so for "C:\Windows\system32" iPos is 3 and the first three
            ' characters give "C:\"; with no backslash iPos is 0, Mid yields "" and the
            ' SystemDrive environment variable plus a backslash is used instead.
            iPos = InStr(Environment.SystemDirectory, "\")
            sSystemDrive = Mid(System.Environment.SystemDirectory.Trim(), 1, iPos)
            If sSystemDrive = "" Then sSystemDrive = Environment.GetEnvironmentVariable("SystemDrive") & "\"
            ' Collects the characters after the drive up to the next backslash, giving the Windows
            ' folder name, "Windows" in the example above.
            For iNext = (iPos + 1) To System.Environment.SystemDirectory().Length
                If Mid(System.Environment.SystemDirectory.Trim(), iNext, 1) = "\" Then
                    Exit For
                End If
                strOSFolder = strOSFolder + Mid(System.Environment.SystemDirectory.Trim(), iNext, 1)
            Next
            ' Profile entries are fixed paths relative to the drive, while the OS entries are
            ' built on strOSFolder so they follow the folder Windows is installed in.
            Select Case path.ToUpper
                Case "DOCTANDSET"
                    sFolderPath = "Documents and Settings"
                Case "ALLUSERS"
                    sFolderPath = "Documents and Settings\All Users"
                Case "APLICATION DATA"
                    sFolderPath = "Documents and Settings\All Users\Application Data"
                Case "CYDETRA"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra"
                Case "DATA"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\Data"
                Case "EDI"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI"
                Case "ABC"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\ABC"
                Case "BCE_PROD"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\BCE_PROD"
                Case "BCE_PROD_800"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\BCE_PROD_800"
                Case "DENTAIDE"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\DENTAIDE"
                Case "MDC"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\MDC"
                Case "NDC800"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\NDC800"
                Case "PBC"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\EDI\PBC"
                Case "IMAGES"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\Images"
                Case "CLINICAL"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\Clinical"
                Case "PATIENTDOCUMENTS"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\PATIENTDOCUMENTS"
                Case "EMPLOYEEDOCUMENTS"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\EMPLOYEEDOCUMENTS"
                Case "IMAGEGALLERY"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\IMAGEGALLERY"
                Case "IMAGESETS"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\IMAGESETS"
                Case "LABRX"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\LABRX"
                Case "XRAYS"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\IMAGES\XRAYS"
                Case "INSIDELIVE"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\INSIDELIVE"
                Case "UPDATES"
                    sFolderPath = "Documents and Settings\All Users\Application Data\CydeTra\UPDATES"
                Case "PROGRAMFILES"
                    sFolderPath = "PROGRAM FILES"
                Case "LIVEDDM"
                    sFolderPath = "PROGRAM FILES\LIVEDDM"
                Case "WINDOWS"
                    sFolderPath = strOSFolder
                Case "ADMINTOOLS"
                    sFolderPath = strOSFolder + "\ADMIN TOOLS"
                Case "FONTS"
                    sFolderPath = strOSFolder + "\FONTS"
                Case "HELP"
                    sFolderPath = strOSFolder + "\HELP"
                Case "INF"
                    sFolderPath = strOSFolder + "\INF"
                Case "OTHER"
                    sFolderPath = strOSFolder + "\INF\OTHER"
                Case "MSAGENT"
                    sFolderPath = strOSFolder + "\MSAGENT"
                Case "SYSTEM32"
                    sFolderPath = strOSFolder + "\SYSTEM32"
                Case "DRIVERS"
                    sFolderPath = strOSFolder + "\SYSTEM32\DRIVERS"
                Case "RESOURCES"
                    sFolderPath = strOSFolder + "\SYSTEM32\RESOURCES"
                Case "1033"
                    sFolderPath = strOSFolder + "\SYSTEM32\RESOURCES\1033"
            End Select
            ' Worked example: "drivers" with the system directory above returns
            ' "C:\Windows\SYSTEM32\DRIVERS\", and "ALLUSERS" returns "C:\Documents and
            ' Settings\All Users\".
            If sFolderPath = "" Then
                Return ""
            Else
                Return sSystemDrive + sFolderPath + "\"
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Ensures the settings key tree exists under HKEY_CURRENT_USER; svr "1" also builds the
    ''' UpdateWiz branch. Each key is created only when ReadRegisterKeyValue reports "None", so a
    ''' rerun leaves existing keys and values alone. Parents are checked before children because
    ''' CreateSubRegisterKey opens the parent path and fails if it is absent.
    ''' </summary>
    Public Sub RegisteryLiveDDM(ByVal svr As String)
        Dim objRegistry1 As New clsRegistery
        Try
            objRegistry1.RegisterPath = "software\VB and VBA Program Settings"
            If objRegistry1.ReadRegisterKeyValue = "None" Then
                objRegistry1.RegisterPath = "software"
                objRegistry1.RegisterKey = "VB and VBA Program Settings"
                objRegistry1.CreateSubRegisterKey()
            End If
            ' Only the "None" result matters for these existence checks; RegisterKey keeps
            ' whatever was set earlier and merely selects which value is read.
            objRegistry1.RegisterPath = "software\VB and VBA Program Settings\liveDDM"
            If objRegistry1.ReadRegisterKeyValue = "None" Then
                objRegistry1.RegisterPath = "software\VB and VBA Program Settings"
                objRegistry1.RegisterKey = "liveDDM"
                objRegistry1.CreateSubRegisterKey()
                ' Creating UpdateWiz here, with its parent known to exist, means the svr "1" block
                ' below finds it already present on a first run.
                If svr = "1" Then
                    objRegistry1.RegisterPath = "software\VB and VBA Program Settings"
                    objRegistry1.RegisterKey = "UpdateWiz"
                    objRegistry1.CreateSubRegisterKey()
                End If
            End If
            objRegistry1.RegisterPath = "software\VB and VBA Program Settings\liveDDM\Settings"
            If objRegistry1.ReadRegisterKeyValue = "None" Then
                objRegistry1.RegisterPath = "software\VB and VBA Program Settings\liveDDM"
                objRegistry1.RegisterKey = "Settings"
                objRegistry1.CreateSubRegisterKey()
            End If
            If svr = "1" Then
                objRegistry1.RegisterPath = "software\VB and VBA Program Settings\UpdateWiz"
                If objRegistry1.ReadRegisterKeyValue = "None" Then
                    objRegistry1.RegisterPath = "software\VB and VBA Program Settings"
                    objRegistry1.RegisterKey = "UpdateWiz"
                    objRegistry1.CreateSubRegisterKey()
                End If
                objRegistry1.RegisterPath = "software\VB and VBA Program Settings\UpdateWiz\Settings"
                If objRegistry1.ReadRegisterKeyValue = "None" Then
                    objRegistry1.RegisterPath = "software\VB and VBA Program Settings\UpdateWiz"
                    objRegistry1.RegisterKey = "Settings"
                    objRegistry1.CreateSubRegisterKey()
                    ' The lower-case "updatewiz" opens the same key, since registry key names are
                    ' case-insensitive.
                    objRegistry1.RegisterPath = "software\VB and VBA Program Settings\updatewiz\Settings"
                    objRegistry1.RegisterKey = "where"
                    ' The Integer 2 goes through the String property, so it is stored as the
                    ' string "2", and only when the "where" value is absent, which
                    ' ReadRegisterKeyValue reports as Nothing.
                    objRegistry1.RegisterKeyValue = 2
                    If objRegistry1.ReadRegisterKeyValue Is Nothing Then
                        objRegistry1.WriteRegisterKeyValue()
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure, such as a parent key that cannot be opened, is shown to the user and
            ' recorded in sLiveDDMBZ instead of reaching the caller.
            sLiveDDMBZ = True
            MsgBox(ex.Message)
        End Try
    End Sub
End Module
