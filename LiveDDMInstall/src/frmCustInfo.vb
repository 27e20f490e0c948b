' Collects customer, SQL Server and folder choices and then runs the install from the Next button.
' For the Server option, btnNext_Click checks the folders, checks that the FTP port answers and
' verifies the customer through clsVerify. It then makes sure a SQL Server instance exists,
' installing SQL Server Express if needed, restores the database from a backup, records the server
' and database names in the settings registry and runs the scripts. Both options then go through
' InstallWorkstattion, which copies and registers the files named in an XML manifest, creates
' shortcuts and adds the Add/Remove Programs entry. The helpers share state through clsCommon
' fields, above all sLiveDDMBZ: a helper sets it after showing its own error, and btnNext_Click
' checks it after each stage to stop early.
Imports System.Data.OleDb
Imports System.Threading
Imports System.IO
Imports System.IO.Path
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Drawing.Printing

' UpdateWiz imports
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.Win32
Imports System.Security
Imports System.Web
Imports System.Web.Mail
Public Class frmCustInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Win32 drive-type query, ANSI entry point. It takes a path and returns one of the constants
    ''' declared below, which mirror the standard drive-type codes.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer
    ''' <summary>
    ''' Holds the database file name. btnNext_Click overwrites it with the typed name plus ".mdf",
    ''' and strips the extension back off with Mid(…, Length - 4): "Sales.mdf" has length 9, so
    ''' Mid(1, 5) gives "Sales".
    ''' </summary>
    Dim sDBFileName As String = "LiveDDM"
    ''' <summary>
    ''' Return values of GetDriveType. Only Network is compared in this form.
    ''' </summary>
    Const Unknown As Integer = 0
    Const NoRootDrive As Integer = 1
    Const Removable As Integer = 2
    Const LocalDisk As Integer = 3
    Const Network As Integer = 4
    Const CD As Integer = 5
    Const RAMDrive As Integer = 6

    ''' <summary>
    ''' An exception while the designer builds the controls is caught and shown as a request to
    ''' install the .NET Framework. The constructor still returns normally.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Catch ex As Exception
            MsgBox("Please install .Net Framework!")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole install in one click handler. Each validation failure clears lblWarning and
    ''' leaves with Exit Sub, so the user can correct the input and click again. On success it ends
    ''' the process with End. The shared failure flag is reset first, so flags left over from
    ''' earlier actions, such as LoadSQLServers at startup, do not block this run.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim v As New clsVerify

        clsCommon.sLiveDDMBZ = False

        Try

            ' Only the Server option touches SQL Server, the customer check or the registry
            ' database settings. A workstation goes straight to InstallWorkstattion.
            If UCase(Trim(cobOptions.Text)) = "SERVER" Then

                '/////////Verify the existance of the UPdate Directory until update files start///////////////////////////////////
                If System.IO.Directory.Exists(txtUpdateDir.Text.Trim & "\") = False Then
                    ' Answering No abandons the click with nothing changed. If the text box is
                    ' empty, the path checked is just "\", the root of the current drive, so the
                    ' empty-text checks further down are what catch a blank folder.
                    If MsgBox("Can not find the update files directory,do you want to create it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        System.IO.Directory.CreateDirectory(txtUpdateDir.Text.Trim & "\")
                    End If
                End If
                If System.IO.Directory.Exists(txtTargetDir.Text.Trim & "\") = False Then
                    If MsgBox("Can not find the Database directory,do you want to create it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        System.IO.Directory.CreateDirectory(txtTargetDir.Text.Trim & "\")
                    End If
                End If
                ' Checked before any database or file work, so an unreachable server stops the
                ' install while nothing has been changed yet.
                If Not IsConnectionAvailable() Then
                    MsgBox("The system can't verify the user because the FTP server is not available!")
                    Exit Sub
                End If

                '//////////////////Check the enviroment to backup and restore database ///////////////////////////////////////////
                If GetDriveType(Trim(clsCommon.varStartPath & "\")) = Network Then
                    MsgBox("Network path is not supported to restore database!")
                    Exit Sub
                End If

                ' For an instance that is already listed, a bare name gets the machine prefix. For
                ' example, "sqlexpress" on machine PC1 becomes "PC1\SQLEXPRESS", matching the form
                ' in which the instance list and CheckInstance compare names. "(LOCAL)" is left as
                ' typed because it is mapped further down.
                If CheckInstance() = True And UCase(cobSQLServer.Text.Trim) <> "(LOCAL)" Then
                    'change the localInstance name to the machine+localinstance
                    If InStr(cobSQLServer.Text.Trim, Environment.MachineName.Trim) = 0 Then
                        cobSQLServer.Text = Environment.MachineName.Trim & "\" & UCase(cobSQLServer.Text.Trim)
                    End If
                End If

                ' Assumes SQL Server is present. InstallSqlServer sets this again from its
                ' installer's exit code when it has to install.
                clsCommon.sInstallSQL = True

                'verify the customer name and ID
                lblWarning.Text = "Checking the customer....."

                ' Each required field is checked in turn. The first blank one is reported and the
                ' label cleared, so only one message appears per click.
                If Trim(txtCustName.Text) = "" Then
                    MsgBox("Please input the customer name!")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                If Trim(txtCustID.Text) = "" Then
                    MsgBox("Please input the customer ID!")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                If Trim(txtPassword.Text) = "" Then
                    MsgBox("Please input the Password!")
                    lblWarning.Text = ""
                    Exit Sub
                End If
                If Trim(txtDBName.Text) = "" Then
                    MsgBox("Please input the Datbase name!")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                ' Stored with a trailing backslash, ready for paths that are appended to it.
                clsCommon.varUpdatesPath = Me.txtUpdateDir.Text.Trim & "\"
                v.CustomerName = txtCustName.Text.Trim
                v.CustomerID = txtCustID.Text.Trim

                ' Fails both for an unknown customer and for an expired one. The message covers
                ' both because VerifyUser returns a single Boolean.
                If Not v.VerifyUser() Then
                    MsgBox("There is no the customer in the database or over the expiry date!")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                If Trim(cobSQLServer.Text.Trim) = "" Then
                    MsgBox("Please select a Instance or input a new one!")
                    lblWarning.Text = ""
                    Exit Sub
                Else
                    ' txtInstanceName becomes the copy of the instance name that the rest of this
                    ' method reads from.
                    txtInstanceName.Text = Trim(cobSQLServer.Text.Trim)
                End If

                If Trim(txtDatabaseName.Text) = "" Then
                    MsgBox("Please select a Backup Database source or input one")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                If Trim(txtTargetDir.Text) = "" Then
                    MsgBox("Please select a store Database folder")
                    lblWarning.Text = ""
                    Exit Sub
                End If
                If Trim(txtUpdateDir.Text) = "" Then
                    MsgBox("Please select a Update Files folder")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                ' Builds the file name from the database name box, e.g. "Sales" gives "Sales.mdf".
                ' Later calls get the bare name back with Mid.
                sDBFileName = Trim(txtDBName.Text.Trim) & ".mdf"
                ' Refuses to restore over an .mdf of the same name already in the target folder,
                ' since the restore would place its data file there.
                If v.VerifyFilesExists(txtTargetDir.Text.Trim & "\" & Trim(txtDBName.Text.Trim) & ".mdf") = True Then
                    MsgBox("The store DB folder has the same name database files")
                    lblWarning.Text = ""
                    Exit Sub
                End If

                ' "." and "(LOCAL)" both map to the machine name plus a backslash, e.g. "PC1\".
                ' Any other text is used as typed, including the prefixed form set above.
                If UCase(Trim(txtInstanceName.Text.Trim)) = "." Or UCase(Trim(txtInstanceName.Text.Trim)) = "(LOCAL)" Then
                    clsCommon.strInstanceName = Environment.MachineName.Trim & "\"
                Else
                    clsCommon.strInstanceName = Trim(txtInstanceName.Text.Trim)
                End If

                clsCommon.strPWD = Trim(txtPassword.Text.Trim)

                ' Checked again now that the combo text may carry the machine prefix. If the
                ' instance exists, an existing database of the same name needs the user's consent
                ' to be overwritten. Otherwise the user is offered a fresh SQL Server install.
                If CheckInstance() = True Then
                    ' Uses the sa SQL login against master, so the instance must allow SQL
                    ' authentication; InstallSqlServer sets SECURITYMODE=SQL for that reason. This
                    ' string is set before VerifyLiveDDM and RewriteDatabase run.
                    clsCommon.connStrMaster = "uid=sa;pwd=" & clsCommon.strPWD & ";database=master;data source=" & clsCommon.strInstanceName
                    If v.VerifyLiveDDM(Mid(sDBFileName, 1, sDBFileName.Length - 4)) = True Then
                        If MsgBox("The database has existed in the instance,do you want to rewrite it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            v.RewriteDatabase(Mid(sDBFileName, 1, sDBFileName.Length - 4))
                        Else
                            'exit function if user doesn't accept the recommendation.
                            lblWarning.Text = ""
                            Exit Sub
                        End If
                    End If
                Else
                    lblWarning.Text = ""

                    If MsgBox("There is no the Instance on the machine!Install it right now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' A failed install ends the whole process inside InstallSqlServer. An
                        ' exception there sets the failure flag, which is next checked after the
                        ' restore.
                        InstallSqlServer(Trim(txtInstanceName.Text.Trim), Trim(txtPassword.Text.Trim), Trim(txtTargetDir.Text.Trim))
                    Else
                        lblWarning.Text = ""
                        Exit Sub
                    End If

                    'change the localInstance name to the machine+localinstance
                    clsCommon.strInstanceName = Environment.MachineName.Trim & "\" & Trim(txtInstanceName.Text.Trim)
                End If

                ' Brings the form back and repaints it after the external installer and message
                ' boxes, before the long restore runs.
                Me.Show()
                Application.DoEvents()

                ' Rebuilt because strInstanceName may have changed in the install branch above.
                clsCommon.connStrMaster = "uid=sa;pwd=" & clsCommon.strPWD & ";database=master;data source=" & clsCommon.strInstanceName
                ' connStrLiveDDM targets the restored database itself, with a 30-second connect
                ' timeout.
                clsCommon.connStrLiveDDM = "uid=sa;pwd=" & clsCommon.strPWD & ";database=" & Mid(sDBFileName, 1, (sDBFileName.Length - 4)) & ";connect timeout=30;data source=" & clsCommon.strInstanceName

                'verify the database
                lblWarning.Text = "   Restoring Database..."
                Application.DoEvents()

                ' Asked again just before the restore. Answering No does not stop the restore call
                ' that follows.
                If System.IO.Directory.Exists(txtTargetDir.Text.Trim) = False Then
                    If MsgBox("There is no the folder for Database,do you want to create it", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        System.IO.Directory.CreateDirectory(txtTargetDir.Text.Trim)
                    End If
                End If

                ' Passes the backup file, the target folder with a trailing backslash, and the
                ' bare database name. The failure flag is checked straight after it, so a failed
                ' restore stops before any registry setting is written.
                v.RestoreLiveDDM(txtDatabaseName.Text.Trim, txtTargetDir.Text.Trim & "\", Mid(sDBFileName, 1, (sDBFileName.Length - 4)))
                ' Registry helper reused for all the settings reads and writes below.
                Dim SS As New clsRegistery
                If clsCommon.sLiveDDMBZ = True Then
                    lblWarning.Text = ""
                    Exit Sub
                End If

                ' Passes "1", the same code InstallWorkstattion uses for the Server option.
                clsCommon.RegisteryLiveDDM("1")
                Dim strCServer$, strOldCServer$, strOldCDB$, strCDB$
                SS.RegisterPath = "software\VB and VBA Program Settings\liveddm\settings"
                SS.RegisterKey = "servername"
                ' Each key is read twice, once to test for a missing value and once to take it. A
                ' missing key is shown to the user as "None".
                If SS.ReadRegisterKeyValue Is Nothing Then
                    strOldCServer = "None"
                Else
                    strOldCServer = SS.ReadRegisterKeyValue.Trim
                End If

                SS.RegisterPath = "software\VB and VBA Program Settings\liveddm\settings"
                SS.RegisterKey = "dbname"
                If SS.ReadRegisterKeyValue Is Nothing Then
                    strOldCDB = "None"
                Else
                    strOldCDB = SS.ReadRegisterKeyValue.Trim
                End If

                ' The new server and database names are filled in only when one of the old values
                ' is non-empty. If both stored values read back as empty strings, the new names
                ' stay unset and the prompt shows them blank.
                If strOldCServer <> "" Or strOldCDB <> "" Then ' Old DB Exists...
                    strCServer = clsCommon.strInstanceName.Trim
                    strCDB = Mid(sDBFileName, 1, (sDBFileName.Length - 4))
                End If

                'We should ask the user if they want to replace the database information
                If MsgBox("The Original Datbase setup:" & vbNewLine & vbNewLine & "Server Name:" & strOldCServer & "     " & "Database Name:" & strOldCDB & vbNewLine & vbNewLine & "The new database setup:" & vbNewLine & vbNewLine & "Server Name:" & strCServer & "     " & "Database Name:" & strCDB & vbNewLine & vbNewLine & "Do you want to update?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    SS.RegisterPath = "software\VB and VBA Program Settings\liveddm\settings"
                    SS.RegisterKey = "servername"
                    SS.RegisterKeyValue = strCServer
                    SS.WriteRegisterKeyValue()

                    SS.RegisterKey = "dbname"
                    SS.RegisterKeyValue = strCDB
                    SS.WriteRegisterKeyValue()

                    ' The temporary database name is the chosen name plus "Temp", e.g.
                    ' "SalesTemp".
                    SS.RegisterKey = "DBNameTemp"
                    SS.RegisterKeyValue = strCDB & "Temp"
                    SS.WriteRegisterKeyValue()
                End If

                '/////////////Executing the script///////////////////////////////////////////
                Me.Refresh()
                ' The wait cursor covers the script and feature-update calls, which run on the UI
                ' thread with no progress display.
                Me.Cursor = Cursors.WaitCursor
                v.ExecuteSQLScript()

                v.UpdateFeature()

                Me.Cursor = Cursors.Default
            End If

            ' Both options reach this point. For the Server option, the database work above has
            ' already finished.
            InstallWorkstattion()
            ' A failed copy, registration or shortcut was shown and set the flag, so the install
            ' is not reported as done.
            If clsCommon.sLiveDDMBZ = True Then
                lblWarning.Text = ""
                Exit Sub
            End If

            ' For "C:\Windows\system32", Loc is 3 and varSysDirDrive becomes "C:\", the root that
            ' "program files\..." is appended to.
            Dim Loc% = InStr(Environment.SystemDirectory.Trim, "\")
            Dim varSysDirDrive As String = Mid(Environment.SystemDirectory.Trim, 1, Loc)
            ' Fallback for when the system directory holds no backslash, so Mid returned an empty
            ' string.
            If varSysDirDrive = "" Then varSysDirDrive = Environment.GetEnvironmentVariable("SystemDrive") & "\"
            If UCase(Trim(cobOptions.Text)) = "SERVER" Then
                ' The follow-on program is started hidden, and End terminates the installer at
                ' once without closing the form normally. The bare End further down does the same
                ' after a No answer.
                If MsgBox("LiveDDM Successfully installed!Do you with to run the Update Wizard to get the most up to date version of LiveDDM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Shell(varSysDirDrive + "program files\liveddm\updatewiz.exe", AppWinStyle.Hide)
                    End
                End If
            Else
                If MsgBox("LiveDDM Successfully installed!do you wish to run the Starter?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Shell(varSysDirDrive + "program files\liveddm\starter.exe", AppWinStyle.Hide)
                    End
                End If
            End If


            End
        Catch ex As Exception
            ' Helpers show their own message before setting the flag, so a failure that was
            ' already reported is not shown a second time.
            If clsCommon.sLiveDDMBZ = False Then
                MsgBox(ex.Message, , "LiveDDM Installer")
            End If
            lblWarning.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' True when the combo text names a listed server, either as typed or with the machine name in
    ''' front, compared case-insensitively. For example, text "sqlexpress" matches the item
    ''' "PC1\SQLEXPRESS" through the second form. An empty list always gives False.
    ''' </summary>
    Public Function CheckInstance() As Boolean
        Dim i% = 0

        If cobSQLServer.Items.Count = 0 Then
            Return False
        End If

        For i = 0 To (cobSQLServer.Items.Count - 1)
            If UCase(Trim(cobSQLServer.Text)) = UCase(Me.cobSQLServer.Items.Item(i)) Or (Environment.MachineName.Trim & "\" & UCase(Trim(cobSQLServer.Text)) = UCase(Me.cobSQLServer.Items.Item(i))) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs the bundled SQL Server Express setup and blocks until it exits. Exit code 0 counts as
    ''' success. Any other code shows a message and ends the whole installer with End. An exception
    ''' sets the shared failure flag instead, so the caller carries on to its next flag check.
    ''' </summary>
    Public Sub InstallSqlServer(ByVal strInstancename$, ByVal strStrongPass$, ByVal strTargetDir$)
        Dim CmdStartInfo As ProcessStartInfo
        Dim CmdProcess As Process
        Dim sOptions$

        Try
            CmdStartInfo = New ProcessStartInfo
            CmdProcess = New Process
            ' Value passed as DISABLENETWORKPROTOCOLS in the arguments below.
            sOptions = "0"

            Application.DoEvents()
            If System.IO.Directory.Exists(strTargetDir) = False Then
                System.IO.Directory.CreateDirectory(strTargetDir)
            End If

            ' varStartPath has no trailing backslash, so the relative path starts with one.
            CmdStartInfo.FileName = clsCommon.varStartPath + "\commonfiles\sqlserver2005\sqlexpr.exe"
            ' DISABLENETWORKPROTOCOLS is 0, and each directory argument ends in a backslash. The
            ' password and the directories are quoted, since they may hold spaces.
            CmdStartInfo.Arguments = "/qb SQLACCOUNT=" & Chr(34) & "NT AUTHORITY\SYSTEM" & Chr(34) & " ADDLOCAL=ALL DISABLENETWORKPROTOCOLS=" & sOptions & " SECURITYMODE=SQL " & "INSTANCENAME=" & strInstancename & " SAPWD=" & Chr(34) & strStrongPass & Chr(34) & " " & "INSTALLSQLDIR=" & Chr(34) & Trim(strTargetDir) & "\" & Chr(34) & " " & "INSTALLSQLDATADIR=" & Chr(34) & Trim(strTargetDir) & "\" & Chr(34)

            CmdProcess.StartInfo = CmdStartInfo
            CmdProcess.Start()
            ' The UI thread is blocked for the whole SQL setup. The Show and DoEvents calls that
            ' follow repaint the form afterwards.
            CmdProcess.WaitForExit()
            Me.Show()
            Application.DoEvents()
            If CmdProcess.ExitCode = 0 Then
                MsgBox("The SQL server 2005 has been installed!", , "LiveDDM Installer")
                clsCommon.sInstallSQL = True
                ' The combo text is still the bare instance name here, because the prefixing in
                ' btnNext_Click runs only for instances already listed. For example, "sqlexpress"
                ' becomes "PC1\SQLEXPRESS" and is added to the list, so a later CheckInstance
                ' finds it.
                cobSQLServer.Text = Environment.MachineName.Trim & "\" & UCase(cobSQLServer.Text.Trim)
                cobSQLServer.Items.Add(cobSQLServer.Text)
            Else
                MsgBox("The SQL server 2005 has not been installed!")
                clsCommon.sInstallSQL = False
                End
            End If
            CmdProcess.Close()
        Catch ex As Exception
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
            lblWarning.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Runs the bundled backward-compatibility .msi and waits for it. Because Process starts it
    ''' through the shell by default, the .msi opens with its associated installer. Unlike
    ''' InstallSqlServer, a non-zero exit code only shows a message and clears sInstallSQL; the
    ''' installer keeps running.
    ''' </summary>
    Public Sub InstallSQLDMO()
        Dim CmdStartInfo As ProcessStartInfo
        Dim CmdProcess As Process
        Try
            CmdStartInfo = New ProcessStartInfo
            CmdProcess = New Process

            Application.DoEvents()
            CmdStartInfo.FileName = clsCommon.varStartPath + "\commonfiles\sqlserver2005bc\SQLServer2005_BC.msi"
            CmdStartInfo.Arguments = "/qb"

            CmdProcess.StartInfo = CmdStartInfo
            CmdProcess.Start()
            CmdProcess.WaitForExit()
            Me.Show()
            Application.DoEvents()
            If CmdProcess.ExitCode = 0 Then
                clsCommon.sInstallSQL = True
            Else
                MsgBox("The SQL server backward compatibility has not been updated!")
                clsCommon.sInstallSQL = False
            End If
            CmdProcess.Close()
        Catch ex As Exception
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
            lblWarning.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form before first display: the start path, default folders, captions, the server
    ''' list and the initial selections. The order matters because setting the selected indexes at
    ''' the end fires the selection handlers.
    ''' </summary>
    Private Sub frmCustInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim Tip As New System.Windows.Forms.ToolTip
            Tip.SetToolTip(Me.txtCustName, "Please input the customer name!")
            Tip.SetToolTip(Me.txtCustID, "Please input the customer ID!")

            ' The customer and SQL groups start disabled. Selecting index 0 of cobOptions further
            ' down fires cobOptions_SelectedIndexChanged, which enables them for any option other
            ' than WORKSTATION.
            GrpSQL.Visible = True
            GrpSQL.Enabled = False

            grpCust.Enabled = False
            PB1.Visible = False

            ' Stored without a trailing backslash; every path built from it later adds its own
            ' "\".
            clsCommon.varStartPath = Application.StartupPath.Trim
            If Mid(clsCommon.varStartPath, clsCommon.varStartPath.Length, 1) = "\" Then
                clsCommon.varStartPath = Mid(clsCommon.varStartPath, 1, clsCommon.varStartPath.Length - 1)
            End If

            ' Drops the last character of each folder path, normally its trailing backslash, e.g.
            ' "D:\Data\" becomes "D:\Data". btnNext_Click appends "\" again where it needs one.
            txtTargetDir.Text = Mid(clsCommon.GetFolderPath("DATA"), 1, clsCommon.GetFolderPath("DATA").Trim.Length - 1)
            txtUpdateDir.Text = Mid(clsCommon.GetFolderPath("UPDATES"), 1, clsCommon.GetFolderPath("UPDATES").Trim.Length - 1)

            ' Captions for the groups, labels and buttons are looked up by bracketed keys rather
            ' than fixed in the designer.
            grpCust.Text = clsCommon.GetRegisterValue("[GROP1]")
            GrpSQL.Text = clsCommon.GetRegisterValue("[GROP2]")
            lblCustName.Text = clsCommon.GetRegisterValue("[CNAME]")
            lblCustID.Text = clsCommon.GetRegisterValue("[CUSID]")
            lblInstName.Text = clsCommon.GetRegisterValue("[INSTN]")
            lblStrong.Text = clsCommon.GetRegisterValue("[PASSW]")
            lblTarget.Text = clsCommon.GetRegisterValue("[TADIR]")
            btnCancel.Text = clsCommon.GetRegisterValue("[BTNCA]")
            btnNext.Text = clsCommon.GetRegisterValue("[BTNIN]")
            ' Fills the instance list before the defaults below. A failure here sets the shared
            ' flag, which btnNext_Click resets before use.
            LoadSQLServers()

            txtDatabaseName.Text = "LiveDDM"
            btnDB.Enabled = False
            ' Selecting the first database option fires cobDB_SelectedIndexChanged, which can
            ' replace the "LiveDDM" text set just above with a full backup path or an empty
            ' string.
            If cobDB.Items.Count > 0 Then cobDB.SelectedIndex = 0
            If cobOptions.Items.Count > 0 Then cobOptions.SelectedIndex = 0

            PB1.BackColor = Color.White
            PB1.ForeColor = Color.Blue

        Catch ex As Exception
            lblWarning.Text = ""
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists reachable SQL Servers through the late-bound SQL-DMO COM object. If that object cannot
    ''' be created, CreateObject throws, and the catch sets the failure flag. The COM collection is
    ''' 1-based, hence the loop from 1. The combo is cleared first so that a refresh does not
    ''' duplicate entries.
    ''' </summary>
    Public Sub LoadSQLServers()
        Dim SQLServers
        Dim sqlapp
        Dim i%

        Try
            sqlapp = CreateObject("sqldmo.application")
            If sqlapp Is Nothing Then Exit Sub
            SQLServers = sqlapp.listAvailableSQLServers

            cobSQLServer.Items.Clear()
            For i = 1 To SQLServers.Count
                cobSQLServer.Items.Add(SQLServers.Item(i))
            Next
            If cobSQLServer.Items.Count > 0 Then cobSQLServer.SelectedIndex = 0

        Catch ex As Exception
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only a Yes answer exits; Application.Exit closes the forms without running the remaining
        ' install steps.
        If MsgBox("Do you want to exit the installation?", MsgBoxStyle.YesNo, "Live DDM Installer") = MsgBoxResult.Yes Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' The folder browser opens at the current text. Cancelling leaves the text unchanged.
    ''' </summary>
    Private Sub btnTarget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTarget.Click

        Try
            fd1.SelectedPath = txtTargetDir.Text.Trim
            If fd1.ShowDialog = DialogResult.OK Then
                txtTargetDir.Text = fd1.SelectedPath.Trim
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "LiveDDM Installer")
            lblWarning.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Second half of every install. It copies the manifest files, creates the desktop and Start
    ''' menu shortcuts and then registers the uninstall entry. An exception sets the shared flag,
    ''' which btnNext_Click checks right after this call. A failure inside InstallFiles only sets
    ''' the flag, so shortcuts are still created before the caller stops.
    ''' </summary>
    Public Sub InstallWorkstattion()
        Dim sServerOrWS$

        Try

            ' "1" marks the Server option and "0" a workstation. InstallFiles uses this code to
            ' decide whether to install shared files.
            If UCase(Trim(cobOptions.Text)) = "SERVER" Then
                sServerOrWS = "1"
            Else
                sServerOrWS = "0"
            End If
            InstallFiles(clsCommon.varStartPath & "\commonfiles\", "liveddmupdateinfo1.xml", sServerOrWS)

            Dim V As New clsVerify
            V.CreateShortCutFunc("LiveDDM", "program files\liveddm\Starter.exe", "Harbor Clinic Systems", "Documents and settings\all users\desktop\")
            V.CreateShortCutFunc("LiveDDM", "program files\liveddm\Starter.exe", "The LiveDDM Application", "Documents and settings\all users\start menu\programs\LiveDDM\")
            ' Only a server gets the update-wizard shortcuts and the Startup-folder shortcut.
            If UCase(Trim(cobOptions.Text)) = "SERVER" Then
                V.CreateShortCutFunc("UpdateWiz", "program files\liveddm\updatewiz.exe", "Harbor Clinic Systems", "Documents and settings\all users\desktop\")
                V.CreateShortCutFunc("UpdateWiz", "program files\liveddm\updatewiz.exe", "The Update Wiz Utility", "Documents and settings\all users\start menu\programs\LiveDDM\")
                V.CreateShortCutFunc("CCD", "Documents and Settings\All Users\Application Data\Harbor Clinic Systems\EDI\ccd32.exe", "CCD", "Documents and settings\all users\start menu\programs\startup\")
            End If
            ' Strips the drive from the system folder so that the target is drive-relative, like
            ' the other shortcut targets. For example, "C:\WINDOWS\SYSTEM32" gives Loc 3, and Mid
            ' from 4 gives "WINDOWS\SYSTEM32".
            Dim Loc% = InStr(clsCommon.GetFolderPath("SYSTEM32"), "\", CompareMethod.Text)
            V.CreateShortCutFunc("Uninstall", Mid(clsCommon.GetFolderPath("SYSTEM32"), Loc + 1) & "\liveddmuninstaller.exe", "Uninstall LiveDDM", "Documents and settings\all users\start menu\programs\LiveDDM\")
            AddRemoveLiveDDM()
        Catch ex As Exception
            lblWarning.Text = ""
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates or updates the uninstall key under HKEY_LOCAL_MACHINE, which needs write access
    ''' there. DisplayName and UninstallString are the two values Windows reads to list the program
    ''' and run its uninstaller. An error here only shows a message and does not set the shared
    ''' flag, so the install still counts as finished.
    ''' </summary>
    Private Sub AddRemoveLiveDDM()
        Dim RegKey As Microsoft.Win32.RegistryKey

        Try


            ' Open registry sub key. The second parameter (True) specifies 
            ' that this sub key is opened with read/write access. 
            RegKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM", True)

            ' Check whether the sub key exists. 
            If RegKey Is Nothing Then
                ' Reached only when the program's own key is missing. The parent key is opened
                ' writable so the child can be created, and the child is reopened below.
                RegKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall", True)
                ' Create the sub key below the uninstall key. 
                RegKey.CreateSubKey("LiveDDM").Close()
            End If

            ' Close the sub key. 
            RegKey.Close()

            ' Open registry sub key.
            RegKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM", True)

            ' SetValue overwrites any earlier values, so running the installer again refreshes
            ' both entries.
            RegKey.SetValue("DisplayName", "LiveDDM")
            RegKey.SetValue("UninstallString", clsCommon.GetFolderPath("SYSTEM32") + "\LiveDDMUninstaller.exe")
            ' Close the sub key. 
            RegKey.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The same folder-browser pattern as btnTarget_Click, but an error here also sets the shared
    ''' flag. btnNext_Click clears that flag when it starts.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            fd1.SelectedPath = txtUpdateDir.Text.Trim
            If fd1.ShowDialog = DialogResult.OK Then
                txtUpdateDir.Text = fd1.SelectedPath.Trim
            End If
        Catch ex As Exception
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message, , "LiveDDM Installer")
            lblWarning.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Walks the XML manifest and acts on each element that has a FileName attribute. UpdateID
    ''' picks the action: 0 creates a folder, 1 installs a file, 2 writes a registry setting only if
    ''' it is absent, and 3 installs a shared file for the Server option only. The c4 attribute asks
    ''' for COM registration, and c5 suppresses both copying and registration for files already
    ''' present. Destination paths are GetFolderPath(Directory) with the file name appended
    ''' directly, so those folder paths must end in a backslash.
    ''' </summary>
    Public Sub InstallFiles(ByVal _xmlFilePath$, ByVal _xmlFileName$, ByVal _ServerorWS$)
        Dim strAttrFilename$
        Dim strAttrDirectory$
        Dim bolAttrC4 As Boolean
        Dim bolAttrC5 As Boolean
        Dim strAttrUpdateID$
        Dim i%
        Dim aReader As XmlTextReader

        Try
            aReader = New XmlTextReader(_xmlFilePath.Trim & "\" & _xmlFileName.Trim)
            ' With no resolver, external DTDs or entities referenced by the manifest are not
            ' fetched.
            aReader.XmlResolver = Nothing
            Dim SS As New clsRegistery
            ' The option code is handed to clsCommon.RegisteryLiveDDM before any file work starts.
            clsCommon.RegisteryLiveDDM(_ServerorWS)
            SS.RegisterPath = "software\VB and VBA Program Settings\liveDDM\Settings"
            lblWarning.Text = "Copy and register files "
            aReader.WhitespaceHandling = WhitespaceHandling.None

            ' The progress bar counts manifest entries processed, not bytes. Its value is set
            ' before each entry is handled.
            PB1.Maximum = 214   'Files
            i = 0
            PB1.Visible = True
            Do While aReader.Read
                aReader.MoveToContent()
                ' MoveToContent lands on the next element. Elements without a FileName attribute,
                ' such as the root, are skipped and not counted.
                If Not aReader.GetAttribute("FileName") Is Nothing Then
                    PB1.Value = i
                    strAttrUpdateID = aReader.GetAttribute("UpdateID")
                    strAttrFilename = aReader.GetAttribute("FileName")
                    strAttrDirectory = aReader.GetAttribute("Directory")
                    bolAttrC4 = CBool(aReader.GetAttribute("c4")) '2
                    bolAttrC5 = CBool(aReader.GetAttribute("c5")) '3
                    lblWarning.Text = "  " & strAttrFilename
                    Application.DoEvents()

                    Select Case strAttrUpdateID

                        ' Creates the folder behind the directory key when that key resolves to a
                        ' non-empty path. An unknown key returns an empty string and is skipped.
                        Case Is = "0" 'Create the directory if does not exists
                            If clsCommon.GetFolderPath(strAttrDirectory) <> "" Then
                                If IO.Directory.Exists(clsCommon.GetFolderPath(strAttrDirectory)) = False Then
                                    IO.Directory.CreateDirectory(clsCommon.GetFolderPath(strAttrDirectory))
                                End If
                            End If

                        Case Is = "1" 'UpdateFile
                            'Lets check the file versions 
                            If File.Exists(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename) Then
                                'Lets check to seee if the file currently existing is older than this
                                'Lets make sure the file has no Read-Only attributes ... 
                                File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                'Now do version checking...
                                Dim fviPackaged As FileVersionInfo = FileVersionInfo.GetVersionInfo(_xmlFilePath & "\" & strAttrFilename)
                                Dim fviInstalled As FileVersionInfo = FileVersionInfo.GetVersionInfo(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                'Lets make sure the current file being updated is less than this one ...
                                ' All four parts are compared, and a packaged file with no version
                                ' is always copied.
                                If fviPackaged.FileVersion = "" OrElse New Version(fviInstalled.FileMajorPart, fviInstalled.FileMinorPart, fviInstalled.FileBuildPart, fviInstalled.FilePrivatePart) < New Version(fviPackaged.FileMajorPart, fviPackaged.FileMinorPart, fviPackaged.FileBuildPart, fviPackaged.FilePrivatePart) Then
                                    If bolAttrC5 = False Then
                                        ' File.Copy is called without overwrite, so the existing
                                        ' file is deleted first; otherwise Copy would throw
                                        ' because the target exists.
                                        File.Delete(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                        File.Copy(_xmlFilePath & "\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                        File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                    End If
                                    'UnRegister and Register (if C4 is true) 
                                    If bolAttrC4 = True And bolAttrC5 = False Then
                                        If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                            ' Shell runs regsvr32 silently (-s) and waits for the
                                            ' unregister run, so the register run starts after
                                            ' it ends.
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                        End If
                                    End If
                                End If
                            Else
                                'file does not exist ... let copy it
                                File.Copy(_xmlFilePath & "\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                'UnRegister and Register (if C4 is true) 
                                If bolAttrC4 = True And bolAttrC5 = False Then
                                    If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                        Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                        Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                    End If
                                End If
                            End If
                        Case Is = "2" 'UpdateRegistery
                            ' The FileName attribute names the registry value and Directory holds
                            ' its data. Writing only when the value is missing keeps settings
                            ' already on the machine through a reinstall.
                            SS.RegisterKey = strAttrFilename
                            SS.RegisterKeyValue = strAttrDirectory
                            If SS.ReadRegisterKeyValue Is Nothing Then
                                SS.WriteRegisterKeyValue()
                            End If
                        Case Is = "3" 'UpdateSharedFile
                            ' shared files are installed for the server option only
                            If _ServerorWS = "1" Then
                                'Lets check the file versions 
                                If File.Exists(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename) Then
                                    'Lets check to seee if the file currently existing is older than this
                                    'Lets make sure the file has no Read-Only attributes ... 
                                    File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                    'Now do version checking...
                                    Dim fviPackaged As FileVersionInfo = FileVersionInfo.GetVersionInfo(_xmlFilePath & "\" & strAttrFilename)
                                    Dim fviInstalled As FileVersionInfo = FileVersionInfo.GetVersionInfo(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                    'Lets make sure the current file being updated is less than this one ...
                                    ' All four parts are compared, and a packaged file with no
                                    ' version is always copied.
                                    If fviPackaged.FileVersion = "" OrElse New Version(fviInstalled.FileMajorPart, fviInstalled.FileMinorPart, fviInstalled.FileBuildPart, fviInstalled.FilePrivatePart) < New Version(fviPackaged.FileMajorPart, fviPackaged.FileMinorPart, fviPackaged.FileBuildPart, fviPackaged.FilePrivatePart) Then
                                        If bolAttrC5 = False Then
                                            File.Delete(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                            File.Copy(_xmlFilePath & "\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                            File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                        End If
                                        'UnRegister and Register (if C4 is true) 
                                        If bolAttrC4 = True And bolAttrC5 = False Then
                                            If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                                Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                                Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                            End If
                                        End If
                                    End If
                                Else
                                    'file does not exist ... let copy it
                                    File.Copy(_xmlFilePath & "\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                    File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                    'UnRegister and Register (if C4 is true) 
                                    If bolAttrC4 = True And bolAttrC5 = False Then
                                        If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                        End If
                                    End If
                                End If

                            End If

                    End Select
                    ' Counts only entries that carried a FileName. This count drives the progress
                    ' bar value on the next entry.
                    i = i + 1
                End If
                aReader.MoveToNextAttribute()
            Loop
            lblWarning.Text = ""
        Catch ex As Exception
            lblWarning.Text = ""
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
        Finally
            ' Closes the reader on success and on failure. The Nothing check covers a constructor
            ' that threw before aReader was assigned.
            If aReader IsNot Nothing Then aReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Manifest walk like InstallFiles but with a fixed manifest, liveddmupdateinfo11.xml in
    ''' commonfiles, and packaged files taken from that folder. Only UpdateID 0 and 1 are acted on,
    ''' so registry and shared-file entries are ignored. There is no progress bar or file-name
    ''' display and no RegisteryLiveDDM call. Errors set the shared flag and show a message.
    ''' </summary>
    Public Sub InstallFiles1()
        Dim strAttrFilename$
        Dim strAttrDirectory$
        Dim bolAttrC4 As Boolean
        Dim bolAttrC5 As Boolean
        Dim strAttrUpdateID$
        Dim i%
        Dim aReader As XmlTextReader

        Try
            aReader = New XmlTextReader(clsCommon.varStartPath & "\commonfiles\liveddmupdateinfo11.xml")
            aReader.XmlResolver = Nothing
            Dim SS As New clsRegistery


            aReader.WhitespaceHandling = WhitespaceHandling.None

            i = 0
            Do While aReader.Read
                aReader.MoveToContent()
                If Not aReader.GetAttribute("FileName") Is Nothing Then
                    strAttrUpdateID = aReader.GetAttribute("UpdateID")
                    strAttrFilename = aReader.GetAttribute("FileName")
                    strAttrDirectory = aReader.GetAttribute("Directory")
                    bolAttrC4 = CBool(aReader.GetAttribute("c4")) '2
                    bolAttrC5 = CBool(aReader.GetAttribute("c5")) '3

                    Application.DoEvents()
                    Select Case strAttrUpdateID
                        Case Is = "0" 'Create the directory if does not exists
                            If clsCommon.GetFolderPath(strAttrDirectory) <> "" Then
                                If IO.Directory.Exists(clsCommon.GetFolderPath(strAttrDirectory)) = False Then
                                    IO.Directory.CreateDirectory(clsCommon.GetFolderPath(strAttrDirectory))
                                End If
                            End If
                        Case Is = "1" 'UpdateFile
                            'Lets check the file versions 
                            If File.Exists(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename) Then
                                'Lets check to seee if the file currently existing is older than this
                                'Lets make sure the file has no Read-Only attributes ... 
                                File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                'Now do version checking...
                                Dim fviPackaged As FileVersionInfo = FileVersionInfo.GetVersionInfo(clsCommon.varStartPath & "\commonfiles\" & strAttrFilename)
                                Dim fviInstalled As FileVersionInfo = FileVersionInfo.GetVersionInfo(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                'Lets make sure the current file being updated is less than this one ...
                                If New Version(fviInstalled.FileMajorPart, fviInstalled.FileMinorPart, fviInstalled.FileBuildPart, fviInstalled.FilePrivatePart) <= New Version(fviPackaged.FileMajorPart, fviPackaged.FileMinorPart, fviPackaged.FileBuildPart, fviPackaged.FilePrivatePart) Then
                                    If bolAttrC5 = False Then
                                        ' Delete before Copy for the same reason as in
                                        ' InstallFiles: Copy does not overwrite.
                                        File.Delete(clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                        File.Copy(clsCommon.varStartPath & "\commonfiles\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                        File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                    End If
                                    'UnRegister and Register (if C4 is true) 
                                    If bolAttrC4 = True And bolAttrC5 = False Then
                                        If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                            Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                        End If
                                    End If
                                End If
                            Else
                                'file does not exist ... let copy it
                                File.Copy(clsCommon.varStartPath & "\commonfiles\" & strAttrFilename, clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename)
                                File.SetAttributes((clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename), FileAttributes.Normal)
                                'UnRegister and Register (if C4 is true) 
                                If bolAttrC4 = True And bolAttrC5 = False Then
                                    If File.Exists(Environment.SystemDirectory.Trim & "\regsvr32.exe") = True Then
                                        Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s -u", AppWinStyle.Hide, True)
                                        Shell((Environment.SystemDirectory.Trim & "\regsvr32.exe") & " " & Chr(34) & clsCommon.GetFolderPath(strAttrDirectory) & strAttrFilename & Chr(34) & " -s ", AppWinStyle.Hide)
                                    End If
                                End If
                            End If
                    End Select
                    i = i + 1
                End If
                ' Called after each element. The next Read continues the walk from there.
                aReader.MoveToNextAttribute()
            Loop
            lblWarning.Text = ""
        Catch ex As Exception
            lblWarning.Text = ""
            clsCommon.sLiveDDMBZ = True
            MsgBox(ex.Message)
        Finally
            If aReader IsNot Nothing Then aReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enables both groups only when the option text is SERVER; any other text disables them.
    ''' </summary>
    Private Sub optServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If UCase(Trim(cobOptions.Text)) = "SERVER" Then
            GrpSQL.Enabled = True
            grpCust.Enabled = True
        Else
            GrpSQL.Enabled = False
            grpCust.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The inverse test: only WORKSTATION disables the groups, and any other text enables them.
    ''' </summary>
    Private Sub optWorkStattion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If UCase(Trim(cobOptions.Text)) = "WORKSTATION" Then
            GrpSQL.Enabled = False
            grpCust.Enabled = False
        Else
            GrpSQL.Enabled = True
            grpCust.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Bound to the option combo. Any choice other than WORKSTATION, including Server, enables the
    ''' customer and SQL groups that btnNext_Click reads.
    ''' </summary>
    Private Sub cobOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobOptions.SelectedIndexChanged
        If UCase(Trim(cobOptions.Text)) = "WORKSTATION" Then
            GrpSQL.Enabled = False
            grpCust.Enabled = False
        Else
            GrpSQL.Enabled = True
            grpCust.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' "NEW" points the restore at the backup bundled under commonfiles and defaults the database
    ''' name. Any other choice clears both fields and enables the browse button. The path box stays
    ''' disabled in both cases, so only btnDB_Click or this handler changes it.
    ''' </summary>
    Private Sub cobDB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobDB.SelectedIndexChanged
        If UCase(Trim(cobDB.Text)) = "NEW" Then
            btnDB.Enabled = False
            txtDatabaseName.Enabled = False
            txtDatabaseName.Text = clsCommon.varStartPath + "\commonfiles\LiveDDMDBFiles\LiveDDMBackup.DDMBak"
            txtDBName.Text = "LiveDDM"
        Else
            btnDB.Enabled = True
            txtDatabaseName.Enabled = False
            txtDatabaseName.Text = ""
            txtDBName.Text = ""
        End If
    End Sub

    Private Sub btnDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDB.Click
        Try
            ' Restricts the picker to .DDMBak backup files, the format the restore step expects.
            OFD.Filter = "SQL Server Backup Files(*.DDMBak)|*.DDMBak"
            OFD.ShowDialog()
            txtDatabaseName.Text = OFD.FileName
        Catch ex As Exception
            MsgBox(ex.Message, , "LiveDDM Installer")
            lblWarning.Text = ""
        End Try
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' Treats the FTP server as available when a TCP connection to port 21, the standard FTP port,
    ''' succeeds. No login is attempted. Any failure, such as a name that won't resolve, a refused
    ''' connection or a timeout, returns False. Only the first resolved address is tried.
    ''' </summary>
    Private Function IsConnectionAvailable() As Boolean
        Dim sc As Socket = Nothing

        Try
            sc = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            Dim EP As New IPEndPoint(Dns.Resolve("ftp.vendor.example").AddressList(0), 21)
            sc.Connect(EP)

            Return True

        Catch ex As Exception
            Return False
        Finally
            ' The socket is closed whether or not the connection succeeded.
            sc.Close()
        End Try
    End Function

    ''' <summary>
    ''' Re-queries the servers. LoadSQLServers clears the list first and then selects the first
    ''' entry again.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        LoadSQLServers()
    End Sub
End Class
