' Checks and prepares a machine for LiveDDM: it checks the Windows, framework and SQL Server
' registry keys, checks the customer against an authorization table, and attaches, restores, drops
' or scripts the LiveDDM database through clsDBAccess. VerifyUser must run before UpdateFeature,
' because it fills the clsCommon chart, professional and expiry fields that UpdateFeature writes
' back into the LiveDDM database. The three connection strings come from clsCommon: connStr for
' the authorization source, connStrLiveDDM for the installed database, and connStrMaster for
' attach, restore, drop and existence checks. Almost every method catches any exception and
' rethrows it as an ArgumentException carrying only the message, so callers see one exception
' type.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Management
Imports System.Security.Principal
Imports System.Runtime.Serialization.Formatters.Binary
Imports IWshRuntimeLibrary


Public Class clsVerify

#Region "Class Attributes"
    ''' <summary>
    ''' Backing strings for the customer properties; both are used inside SQL text by VerifyUser and
    ''' UpdateFeature.
    ''' </summary>
    Private _CustomerName, _CustomerID As String
#End Region

#Region "Interface (Propeties)"
    ''' <summary>
    ''' Typed Object but stored in a String field, so any value assigned is converted to a string on
    ''' set.
    ''' </summary>
    Public Property CustomerName() As Object
        Get
            Return _CustomerName
        End Get
        Set(ByVal Value As Object)
            _CustomerName = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before VerifyUser, whose calls to Trim fail on an unset ID and surface as an
    ''' ArgumentException.
    ''' </summary>
    Public Property CustomerID() As Object
        Get
            Return _CustomerID
        End Get
        Set(ByVal Value As Object)
            _CustomerID = Value
        End Set
    End Property
#End Region

#Region "Interface (Methods)"
    ''' <summary>
    ''' Runs commonfiles\scriptinstall.sql under the start path as one batch against the LiveDDM
    ''' database.
    ''' </summary>
    Public Sub ExecuteSQLScript()
        Dim sr As StreamReader
        Try
            Dim strScript As String = ""
            sr = New StreamReader(clsCommon.varStartPath & "\commonfiles\scriptinstall.sql")
            Do While sr.Peek <> -1
                ' Each line is trimmed and appended with no separator, so the script must not rely
                ' on line breaks: a word ending one line runs straight into the next line's first
                ' word.
                strScript &= Trim(sr.ReadLine)
            Loop
            Dim cDBAccess As New clsDBAccess()
            cDBAccess.dbConnectionString = clsCommon.connStrLiveDDM
            cDBAccess.sqlCommand = strScript
            cDBAccess.returnNoValuefromSQLCommand()
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        Finally
            ' sr is still Nothing if the reader could not be opened, hence the check before
            ' closing.
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the client ID has an authorization row whose expiry date is today or
    ''' later, and as a side effect loads the chart, professional and expiry settings into
    ''' clsCommon.
    ''' </summary>
    Public Function VerifyUser() As Boolean
        Try
            Dim cDBAccess As New clsDBAccess()
            cDBAccess.dbConnectionString = clsCommon.connStr
            cDBAccess.sqlCommand = "select count(*) from [authorization] where  clientid='" & _CustomerID.Trim.Replace("'", "''") & "'"
            ' A count of zero skips everything and returns False, leaving the clsCommon fields
            ' unchanged.
            If cDBAccess.returnOneIntegerfromSQLCommand > 0 Then
                'Retrieve Information
                'Chart
                cDBAccess.sqlCommand = "select top 1 livechart from [authorization] where  clientid='" & _CustomerID.Trim.Replace("'", "''") & "'"
                ' The integer is cast to Boolean, so any nonzero livechart value means the chart
                ' feature is enabled.
                clsCommon.varChart = CType(cDBAccess.returnOneIntegerfromSQLCommand(), Boolean)
                'Professional
                cDBAccess.sqlCommand = " select top 1 professional from [authorization] where  clientid='" & _CustomerID.Trim.Replace("'", "''") & "'"
                clsCommon.varProfessional = CType(cDBAccess.returnOneIntegerfromSQLCommand(), Boolean)
                'ExpiryDate
                cDBAccess.sqlCommand = " select top 1 expirydate from [authorization] where  clientid='" & _CustomerID.Trim.Replace("'", "''") & "'"
                clsCommon.varExpiryDate = CDate(cDBAccess.returnOneStringfromSQLCommand())

                ' The comparison is by date, so an expiry equal to today still passes: with today
                ' as the 10th, an expiry on the 9th returns False and one on the 10th returns
                ' True.
                If clsCommon.varExpiryDate < Now.Date Then Return False Else Return True

            End If

            Return False
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds one batch of update statements from the values VerifyUser loaded and sends it to the
    ''' LiveDDM database in a single call.
    ''' </summary>
    Public Function UpdateFeature() As Boolean
        Try
            Dim sqlStr As String
            Dim cDBAccess As New clsDBAccess()
            Dim intFeature As Integer
            ' Boolean flags become 1 or 0 for the isavailable column.
            If clsCommon.varChart = True Then intFeature = 1 Else intFeature = 0
            sqlStr = "update features set isavailable=" & CStr(intFeature) & " where featurename='LiveChartTools' "
            If clsCommon.varProfessional = True Then intFeature = 1 Else intFeature = 0
            sqlStr = sqlStr & "update features set isavailable=" & CStr(intFeature) & " where featurename='Professional' "
            ' Dates are turned into text with CStr, so their format follows the current culture of
            ' the installing machine.
            sqlStr = sqlStr & "update [authorization] set value='" & CStr(clsCommon.varExpiryDate) & "'  where name='ExpiryDate' "
            sqlStr = sqlStr & "update [authorization] set value='" & CStr(Now.Date) & "'  where name='AuthDate' "
            sqlStr = sqlStr & "update [authorization] set value='" & Replace(_CustomerID, "'", "''") & "'  where name='ClientID' "
            sqlStr = sqlStr & "update [authorization] set value='" & Replace(_CustomerName, "'", "''") & "'  where name='ClientName' "
            ' Updates every row of officeinformation, as the statement has no where clause.
            sqlStr = sqlStr & " update [officeinformation] set updatespath='" & Replace(clsCommon.varUpdatesPath, "'", "''") & "',newestliveddmversion='5.0.0' "
            cDBAccess.dbConnectionString = clsCommon.connStrLiveDDM
            cDBAccess.sqlCommand = sqlStr
            cDBAccess.returnNoValuefromSQLCommand()
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' sVer is a subkey path under HKEY_LOCAL_MACHINE; a missing key gives False. The key is opened
    ''' writable, so without write access the call throws instead of returning False.
    ''' </summary>
    Public Function VerifySqlVersion(ByVal sVer As String) As Boolean
        Try
            Dim baseKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sVer, True)
            If Not baseKey Is Nothing Then
                baseKey.Close()
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same check as VerifySqlVersion, using the key path stored under the "[FW2.0]" entry that
    ''' clsCommon.GetRegisterValue returns.
    ''' </summary>
    Public Function VerifyFrameworkVersion() As Boolean
        Try
            Dim baseKey As RegistryKey = Registry.LocalMachine.OpenSubKey(clsCommon.GetRegisterValue("[FW2.0]"), True)
            If Not baseKey Is Nothing Then
                baseKey.Close()
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Maps the platform and version numbers to a short name; for example Win32NT with major 5 and
    ''' minor 1 gives "WinXP", and Win32Windows with minor 10 gives "Win98".
    ''' </summary>
    Public Function VerifyCurrentOS() As String
        Try
            Select Case Environment.OSVersion.Platform
                Case PlatformID.Win32S
                    Return "Win 3.1"
                Case PlatformID.Win32Windows
                    Select Case Environment.OSVersion.Version.Minor
                        Case 0
                            Return "Win95"
                        Case 10
                            Return "Win98"
                        Case 90
                            Return "WinME"
                        Case Else
                            Return "Unknown"
                    End Select
                Case PlatformID.Win32NT
                    Select Case Environment.OSVersion.Version.Major
                        Case 3
                            Return "NT 3.51"
                        Case 4
                            Return "NT 4.0"
                        Case 5
                            Select Case Environment.OSVersion.Version.Minor
                                Case 0
                                    Return "Win2000"
                                Case 1
                                    Return "WinXP"
                                Case 2
                                    Return "Win2003"
                            End Select
                    End Select

            End Select
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' True when either the data file or the log file exists in the folder; Or evaluates both
    ''' checks.
    ''' </summary>
    Public Function VerifyFiles(ByVal strPath As String) As Boolean
        Dim sPath As String = strPath.Trim & "\"
        If ((File.Exists(sPath & "LiveDDM.mdf") = True) Or File.Exists(sPath & "LiveDDM.ldf")) Then Return True Else Return False
    End Function
    Public Function VerifyFilesExists(ByVal strFile As String) As Boolean
        If File.Exists(strFile) = True Then Return True Else Return False
    End Function
    ''' <summary>
    ''' strPath is the full path of the data file. A read-only file has its attributes replaced by
    ''' Archive alone before SQL Server attaches it.
    ''' </summary>
    Public Sub AttachLiveDDM(ByVal strPath As String, ByVal sDBName As String)
        Try

            Dim sPath As String
            sPath = strPath.Trim()
            Dim currentAttributes As FileAttributes = File.GetAttributes(sPath)
            If (currentAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then File.SetAttributes(sPath, FileAttributes.Archive)
            'Attach database
            Dim cDBAccess As New clsDBAccess()
            ' Each row of the 2-by-2 array is one parameter: column 0 holds the name and column 1
            ' the value.
            Dim arrParams(,) As String
            cDBAccess.StoreProcedureName = "sp_attach_db"
            cDBAccess.dbConnectionString = clsCommon.connStrMaster
            ReDim arrParams(1, 1)
            arrParams(0, 0) = "@dbname"
            arrParams(0, 1) = sDBName
            arrParams(1, 0) = "@filename1"
            arrParams(1, 1) = sPath
            cDBAccess.ParamtersArray = arrParams
            cDBAccess.returnNoValuefromSQLSP()


        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Drops the named database and then its "temp" companion if one exists; False means the first
    ''' drop did not report success.
    ''' </summary>
    Public Function RewriteDatabase(ByVal sDBName As String) As Boolean
        Try
            Dim cDBAccess As New clsDBAccess()
            cDBAccess.dbConnectionString = clsCommon.connStrMaster
            ' Closing brackets are doubled so the name stays inside the bracketed identifier.
            cDBAccess.sqlCommand = "drop database [" & Replace(sDBName, "]", "]]") & "]"
            If cDBAccess.returnNoValuefromSQLCommand = True Then
                If VerifyLiveDDM(sDBName & "temp") = True Then
                    cDBAccess.sqlCommand = "drop database [" & Replace(sDBName & "temp", "]", "]]") & "]"
                    If cDBAccess.returnNoValuefromSQLCommand = True Then
                        Return True
                    End If
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    Public Function VerifyLiveDDM(ByVal sDBName As String) As Boolean
        Try
            Dim cDBAccess As New clsDBAccess()
            cDBAccess.dbConnectionString = clsCommon.connStrMaster
            ' sysdatabases holds one row per database on the server, so any count above zero means
            ' the name is in use.
            cDBAccess.sqlCommand = "select count(*) from sysdatabases where name='" & Replace(sDBName, "'", "''") & "'"
            If cDBAccess.returnOneIntegerfromSQLCommand > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' strOS selects the registry path through clsCommon.GetRegisterValue; the result is True only
    ''' when that key exists and its csdversion value is non-blank, which is where Windows records
    ''' the installed service pack.
    ''' </summary>
    Public Function VerifyServicePack(ByVal strOS As String) As Boolean
        Try
            Dim baseKey As RegistryKey = Registry.LocalMachine.OpenSubKey(clsCommon.GetRegisterValue(strOS), True)
            Dim sVal As String = clsCommon.GetRegisterValue(strOS)
            If Not baseKey Is Nothing Then
                ' The earlier value of sVal is replaced here; only csdversion decides the result.
                sVal = CStr(baseKey.GetValue("csdversion", ""))
                baseKey.Close()
                If sVal.Trim = "" Then Return False
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    Public Sub close()
        ' clsVerify holds no open connection, file or key between calls, so there is nothing to
        ' release.
    End Sub
    ''' <summary>
    ''' Creates or overwrites a .lnk file in sSaveDir on the system drive, pointing at sTargetPath
    ''' on the same drive.
    ''' </summary>
    Public Sub CreateShortCutFunc(ByVal shortcutName As String, ByVal sTargetPath As String, ByVal sDesc As String, ByVal sSaveDir As String)
        Try
            Dim objShortCutObject As IWshShortcut
            Dim shellObj As New WshShellClass
            Dim iIndex As Integer
            Dim sWorkingFolder As String
            ' iIndex is the first backslash, so sSystemDrive is the system drive root, e.g.
            ' "C:\Windows\system32" gives "C:\". sSaveDir and sTargetPath are relative to it, and
            ' sSaveDir must end in "\" because the name is appended directly.
            iIndex = InStr(Environment.SystemDirectory.Trim, "\")
            Dim sSystemDrive As Object = Mid(Environment.SystemDirectory.Trim, 1, iIndex)
            If sSystemDrive = "" Then sSystemDrive = Environment.GetEnvironmentVariable("SystemDrive") & "\"
            If Not (Directory.Exists(sSystemDrive + sSaveDir)) Then Directory.CreateDirectory(sSystemDrive + sSaveDir)
            objShortCutObject = shellObj.CreateShortcut(sSystemDrive + sSaveDir + shortcutName + ".lnk")
            'Populate it with all the required information
            objShortCutObject.TargetPath = sSystemDrive + sTargetPath
            objShortCutObject.Description = sDesc
            ' The icon is taken from the target file itself.
            objShortCutObject.IconLocation = sSystemDrive + sTargetPath

            ' Scans backwards for the last backslash so the working folder is the target's
            ' directory with its trailing slash, e.g. "App\Bin\run.exe" gives "App\Bin\".
            iIndex = sTargetPath.Length
            While iIndex > 0
                If Mid(sTargetPath, iIndex, 1) = "\" Then
                    sWorkingFolder = Mid(sTargetPath, 1, iIndex)
                    Exit While
                Else
                    iIndex -= 1
                End If
            End While

            objShortCutObject.WorkingDirectory = sSystemDrive + sWorkingFolder
            'Create the Short
            objShortCutObject.Save()
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Probes a fixed update server with a web request; any failure, including a timeout, DNS error
    ''' or HTTP error status, gives False rather than an exception.
    ''' </summary>
    Public Function IsConnectionAvailable() As Boolean
        Dim connetionAddress As New Uri("http://updates-server.example")
        Dim connetionRequest As System.Net.WebRequest = System.Net.WebRequest.Create(connetionAddress)
        Dim connetionResponce As System.Net.WebResponse
        Try
            connetionResponce = connetionRequest.GetResponse()
            ' Closing the response releases the underlying connection.
            connetionResponce.Close()
            connetionRequest = Nothing
            Return True
        Catch exp As Exception
            connetionRequest = Nothing
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Restores a backup over sDBName, with REPLACE letting it overwrite an existing database of
    ''' that name.
    ''' </summary>
    Public Sub RestoreLiveDDM(ByVal strPath_Source As String, ByVal strPath_Des As String, ByVal sDBName As String)
        Try
            Dim cDBAccess As New clsDBAccess()
            cDBAccess.dbConnectionString = clsCommon.connStrMaster
            ' The backup's logical files LiveDDM_dat and LiveDDM_log are moved beside each other
            ' in strPath_Des, which must end in a backslash: with "D:\Data\" and "Shop" they
            ' become "D:\Data\Shop_dat" and "D:\Data\Shop_log".
            cDBAccess.sqlCommand = "RESTORE DATABASE [" & Replace(sDBName, "]", "]]") & "] FROM DISK='" & Replace(strPath_Source, "'", "''") & "' " & _
            "WITH REPLACE, MOVE 'LiveDDM_dat' TO '" & Replace(strPath_Des & sDBName, "'", "''") & "_dat', " & _
            "MOVE 'LiveDDM_log' TO '" & Replace(strPath_Des & sDBName, "'", "''") & "_log', PASSWORD='<backup-password>'"

            cDBAccess.returnNoValuefromSQLCommand()

        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
#End Region

End Class
