Imports LiveDDMInstall

' Starts the SQL Server stand-in from the test folder, serving instance LIVEDDM.
Public NotInheritable Class SqlServerFixture
    Implements IDisposable
    Private ReadOnly server As Process

    Public Sub New()
        ' The catalog is a new folder created for each fixture, so the tests in this class start
        ' with no databases from earlier runs.
        Dim catalog As String = Path.Combine(Path.GetTempPath(), "liveddm-sql-" & Guid.NewGuid().ToString("N"))
        ' The started program gets the quoted catalog folder, port 14331 and the instance name
        ' LIVEDDM. The instance name matches the one built in ServerInstallTests.
        Dim start As New ProcessStartInfo("mono", """" & AppDomain.CurrentDomain.BaseDirectory & "SqlServer.exe"" """ & catalog & """ 14331 LIVEDDM")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        server = Process.Start(start)
        ' Reading the first output line blocks until the server has written something, and that
        ' line is taken as the sign it is ready. Without this wait, a test could connect before
        ' the server listens.
        server.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
    End Sub
End Class

' A server install: up to the licence check through the Install button, and behind it through the
' classes and public subs that btnNext_Click calls, against the stand-in.
Public Class ServerInstallTests
    Implements IClassFixture(Of SqlServerFixture), IDisposable
    Private ReadOnly drive As String = NewDrive()
    Private ReadOnly form As New frmCustInfo()
    Private ReadOnly boxes As New MessageBoxes()
    ''' <summary>
    ''' The full instance name is the machine name plus LIVEDDM, the instance the fixture serves.
    ''' </summary>
    Private ReadOnly instance As String = Environment.MachineName & "\LIVEDDM"
    Private ReadOnly verify As New clsVerify()
    Private ReadOnly target As String

    Public Sub New(ByVal server As SqlServerFixture)
        form.Show()
        ' The Server option enables the customer and SQL groups. The target folder is read after
        ' this from the default data folder, and a trailing backslash is added so file names can
        ' be appended directly.
        form.cobOptions.SelectedIndex = 1
        target = form.txtTargetDir.Text & "\"
        Directory.CreateDirectory(target)
        ' The clsCommon fields are shared and outlive a test, so every constructor resets them.
        ' The master connection is used to drop and restore databases, and the LiveDDM connection
        ' is used to run scripts, both logging in as sa with the form's default password.
        clsCommon.sLiveDDMBZ = False
        clsCommon.strInstanceName = instance
        clsCommon.connStrMaster = "uid=sa;pwd=" & form.txtPassword.Text & ";database=master;data source=" & instance
        clsCommon.connStrLiveDDM = "uid=sa;pwd=" & form.txtPassword.Text & ";database=LiveDDM;connect timeout=30;data source=" & instance
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Texts accumulate across clicks, so the newest text is the outcome of this click.
    ''' </summary>
    Private Function Install() As String
        form.btnNext.PerformClick()
        Return boxes.Shown.Last()
    End Function

    <Fact>
    Public Sub InstallAsksForEachRequiredFieldThenIsRefusedAtTheLicenceCheck()
        Assert.Equal("Please input the customer name!", Install())
        ' The first click first asks to create the updates folder and is answered Yes, so that
        ' folder exists before the customer-name check.
        Assert.Equal("Can not find the update files directory,do you want to create it?", boxes.Shown.First())
        Assert.True(Directory.Exists(form.txtUpdateDir.Text))
        form.txtCustName.Text = "Harbor Clinic"
        Assert.Equal("Please input the customer ID!", Install())
        form.txtCustID.Text = "C-1"
        form.txtDBName.Text = ""
        Assert.Equal("Please input the Datbase name!", Install())
        form.txtDBName.Text = "LiveDDM"
        ' With every field filled in, the click reaches the licence check and is refused. The
        ' instance combo then holds the instance, no FTP message appears, and no database file has
        ' been restored.
        Assert.Equal("There is no the customer in the database or over the expiry date!", Install())
        Assert.Equal(instance, form.cobSQLServer.Text)
        Assert.DoesNotContain("The system can't verify the user because the FTP server is not available!", boxes.Shown)
        Assert.False(Directory.Exists(target & "LiveDDM_dat"))
    End Sub

    <Fact>
    Public Sub CheckInstanceFindsTheListedInstanceWithOrWithoutTheMachineName()
        Assert.Contains(instance, form.cobSQLServer.Items.Cast(Of String)())
        ' A bare, lower-case instance name is accepted as well as the machine-qualified name,
        ' while a name not in the list is rejected.
        form.cobSQLServer.Text = "liveddm"
        Assert.True(form.CheckInstance())
        form.cobSQLServer.Text = instance
        Assert.True(form.CheckInstance())
        form.cobSQLServer.Text = "OTHER"
        Assert.False(form.CheckInstance())
    End Sub

    <Fact>
    Public Sub RestorePutsTheFilesIntoTheFolderAndRewriteDropsTheDatabaseAndItsTempTwin()
        ' Two databases are restored into the same folder under different names. The later
        ' RewriteDatabase("LiveDDM") leaves neither of them, which shows it drops the temp twin
        ' too.
        verify.RestoreLiveDDM(form.txtDatabaseName.Text, target, "LiveDDM")
        verify.RestoreLiveDDM(form.txtDatabaseName.Text, target, "LiveDDMtemp")
        Assert.Equal(File.ReadAllText(form.txtDatabaseName.Text), File.ReadAllText(target & "LiveDDM_dat"))
        Assert.True(File.Exists(target & "LiveDDM_log"))
        Assert.True(verify.VerifyLiveDDM("LiveDDM"))

        Assert.True(verify.RewriteDatabase("LiveDDM"))
        Assert.False(verify.VerifyLiveDDM("LiveDDM") Or verify.VerifyLiveDDM("LiveDDMtemp"))
        Assert.Empty(boxes.Shown)
    End Sub

    <Fact>
    Public Sub DroppingOrOpeningAMissingDatabaseOrRestoringAMissingBackupIsReported()
        ' A failed drop only shows a box. A failed restore or script also sets sLiveDDMBZ, so the
        ' flag is cleared before each of those calls.
        Assert.False(verify.RewriteDatabase("Missing"))
        Assert.StartsWith("Cannot drop the database 'Missing'", boxes.Shown.Last())
        clsCommon.sLiveDDMBZ = False
        verify.RestoreLiveDDM(drive & "/none.DDMBak", target, "LiveDDM")
        Assert.True(clsCommon.sLiveDDMBZ)
        Assert.StartsWith("Cannot open backup device", boxes.Shown.Last())
        clsCommon.sLiveDDMBZ = False
        ' Pointing the LiveDDM connection at a database that does not exist makes ExecuteSQLScript
        ' fail when it opens. The next constructor restores the connection string.
        clsCommon.connStrLiveDDM = clsCommon.connStrLiveDDM.Replace("database=LiveDDM", "database=Missing")
        verify.ExecuteSQLScript()
        Assert.True(clsCommon.sLiveDDMBZ)
        Assert.StartsWith("Cannot open database ""Missing""", boxes.Shown.Last())
    End Sub

    <Fact>
    Public Sub RegistrySettingsForAServerAddTheUpdateWizardKeys()
        ' "0" writes only the liveDDM settings, while "1" also writes UpdateWiz settings with
        ' where set to 2.
        clsCommon.RegisteryLiveDDM("0")
        Assert.NotNull(Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\liveDDM\Settings"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\UpdateWiz"))
        clsCommon.RegisteryLiveDDM("1")
        Assert.Equal("2", Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\UpdateWiz\Settings").GetValue("where"))
    End Sub

    <Fact>
    Public Sub ScriptAndFeatureUpdatesReachTheRestoredDatabase()
        verify.RestoreLiveDDM(form.txtDatabaseName.Text, target, "LiveDDM")
        ' The apostrophe in the name checks that the script doubles single quotes in the SQL it
        ' sends.
        verify.CustomerName = "O'Neil Clinic"
        verify.CustomerID = "C-7"
        clsCommon.varUpdatesPath = form.txtUpdateDir.Text & "\"
        verify.ExecuteSQLScript()
        Assert.True(verify.UpdateFeature())

        ' Executed statements end up in the log file, so the asserts check the exact SQL text that
        ' reached the database.
        Dim log As String = File.ReadAllText(target & "LiveDDM_log")
        Assert.Contains("values ('LiveChartTools', 0);if not exists", log)
        Assert.Contains("set value='O''Neil Clinic'  where name='ClientName'", log)
        Assert.Contains("set value='C-7'  where name='ClientID'", log)
        Assert.Contains("set updatespath='" & clsCommon.varUpdatesPath & "'", log)
        Assert.Empty(boxes.Shown)
    End Sub

    <Fact>
    Public Sub ServerInstallOfTheFilesAddsTheSharedFileAndTheServerShortcuts()
        Dim menu As String = drive & "\Documents and settings\all users\start menu\programs\"
        ' With Server selected in the constructor, the same method also lays down the shared file,
        ' the UpdateWiz shortcuts, the startup shortcut and the UpdateWiz settings.
        form.InstallWorkstattion()
        Assert.Empty(boxes.Shown)
        Assert.True(File.Exists(clsCommon.GetFolderPath("LIVEDDM") & "LiveDDMShared.txt"))
        Assert.Equal(drive & "\program files\liveddm\updatewiz.exe", File.ReadAllLines(drive & "\Documents and settings\all users\desktop\UpdateWiz.lnk")(0))
        Assert.True(File.Exists(menu & "LiveDDM\UpdateWiz.lnk"))
        Assert.True(File.Exists(menu & "startup\CCD.lnk"))
        Assert.Equal("2", Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\UpdateWiz\Settings").GetValue("where"))
    End Sub
End Class
