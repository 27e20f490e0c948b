Imports LiveDDMInstall

' The installer's window and a workstation install, through the form as the program shows it.
Public Class InstallerTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so these initialisers run once per test and in
    ''' this order. NewDrive points SystemDrive at a fresh folder and clears the registry keys
    ''' before the form exists, which is why the default paths the form fills in lie under this
    ''' test's folder.
    ''' </summary>
    Private ReadOnly drive As String = NewDrive()
    Private ReadOnly form As New frmCustInfo()
    ''' <summary>
    ''' The answerer's timer starts here. From this point, any message box the form raises is
    ''' answered Yes, and any other modal dialog goes to the Dialog handler a test sets.
    ''' </summary>
    Private ReadOnly boxes As New MessageBoxes()

    Public Sub New()
        ' Showing the form runs its start-up logic, which fills the captions, folders and default
        ' choices that the first test reads.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The answerer is disposed before the form so that its timer stops and pending messages
        ' are pumped before the window goes.
        boxes.Dispose()
        form.Dispose()
    End Sub

    <Fact>
    Public Sub StartShowsCaptionsFoldersAndDefaultChoices()
        ' Every message box shown is recorded, so an empty list proves the window opened without
        ' asking anything.
        Assert.Empty(boxes.Shown)
        Assert.NotNull(form.PictureBox1.Image)
        Assert.Equal({"Customer Information", "SQL Infomation", "Customer Name:", "Instance Name", "Cancel", "Install"},
                     {form.grpCust.Text, form.GrpSQL.Text, form.lblCustName.Text, form.lblInstName.Text, form.btnCancel.Text, form.btnNext.Text})
        Assert.Equal(drive & "\Documents and Settings\All Users\Application Data\CydeTra\Data", form.txtTargetDir.Text)
        Assert.Equal(drive & "\Documents and Settings\All Users\Application Data\CydeTra\UPDATES", form.txtUpdateDir.Text)
        Assert.Equal("New", form.cobDB.Text)
        ' The default database entry names a file that already exists. The server tests pass this
        ' same path to RestoreLiveDDM.
        Assert.True(File.Exists(form.txtDatabaseName.Text))
        Assert.Equal("LiveDDM", form.txtDBName.Text)
        Assert.Equal("WorkStation", form.cobOptions.Text)
        Assert.False(form.GrpSQL.Enabled Or form.grpCust.Enabled)
    End Sub

    <Fact>
    Public Sub ServerEnablesTheCustomerAndSqlGroupsAndWorkStationDisablesThem()
        ' By the test name and the default text, index 1 is the Server option and index 0 is
        ' WorkStation. Setting SelectedIndex runs the change handling at once, so the group states
        ' can be read right after.
        form.cobOptions.SelectedIndex = 1
        Assert.True(form.GrpSQL.Enabled And form.grpCust.Enabled)
        form.cobOptions.SelectedIndex = 0
        Assert.False(form.GrpSQL.Enabled Or form.grpCust.Enabled)
    End Sub

    <Fact>
    Public Sub ExistingDatabaseClearsBothAndTheBackupButtonTakesTheChosenFile()
        ' The backup file is left empty because only its path is compared after the dialog closes.
        Dim backup As String = drive & "/old.DDMBak"
        File.WriteAllText(backup, "")
        form.cobOptions.SelectedIndex = 1
        ' Index 1 of cobDB picks an existing database, which must empty both name boxes and enable
        ' btnDB.
        form.cobDB.SelectedIndex = 1
        Assert.Equal({"", ""}, {form.txtDatabaseName.Text, form.txtDBName.Text})
        Assert.True(form.btnDB.Enabled)
        ' btnDB opens a modal file dialog, and the timer hands that dialog to this handler. The
        ' handler types the backup path into the last control whose type is exactly ComboBox,
        ' which skips derived combo types, and then clicks Open so the dialog closes with that
        ' file chosen.
        boxes.Dialog = Sub(dialog)
                           dialog.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = backup
                           dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                       End Sub
        ' PerformClick returns only after the dialog has closed, because the timer answers it from
        ' inside the dialog's modal loop on this same thread.
        form.btnDB.PerformClick()
        Assert.Equal(backup, form.txtDatabaseName.Text)
    End Sub

    <Fact>
    Public Sub FolderButtonsTakeTheChosenFolder()
        Directory.CreateDirectory(drive & "/chosen/inner")
        form.cobOptions.SelectedIndex = 1
        ' The path is set on the form's fd1 component, not on the shown window, and the window is
        ' then closed with OK. The assertion below shows that each button takes its result from
        ' fd1.SelectedPath.
        boxes.Dialog = Sub(dialog)
                           form.fd1.SelectedPath = drive & "/chosen"
                           dialog.DialogResult = DialogResult.OK
                       End Sub
        For Each pair In {Tuple.Create(form.btnTarget, form.txtTargetDir), Tuple.Create(form.btnUpdate, form.txtUpdateDir)}
            ' Each box is first set to the inner folder, so the assertion proves the click
            ' replaced the text with the chosen folder.
            pair.Item2.Text = drive & "/chosen/inner"
            pair.Item1.PerformClick()
            Assert.Equal(drive & "/chosen", pair.Item2.Text)
        Next
    End Sub

    <Fact>
    Public Sub CancelAsksThenExits()
        ' The exit question is answered Yes, so the form must close and be disposed.
        form.btnCancel.PerformClick()
        Assert.Equal({"Do you want to exit the installation?"}, boxes.Shown)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub WorkstationInstallPutsDownWhatTheUninstallerInSystem32ThenRemoves()
        Dim home As String = drive & "\Documents and settings\all users\"
        ' The method is called directly with the default WorkStation option. That is why neither
        ' the shared file nor the UpdateWiz shortcut is expected here; the server tests expect
        ' both.
        form.InstallWorkstattion()

        Assert.Empty(boxes.Shown)
        Assert.True(Directory.Exists(clsCommon.GetFolderPath("CYDETRA")))
        ' Folder paths from GetFolderPath are joined to file names with no separator, so they end
        ' in one. The uninstall string checked below, however, is expected with an extra backslash
        ' before the file name.
        Assert.True(File.Exists(clsCommon.GetFolderPath("SYSTEM32") & "LiveDDMUninstaller.exe"))
        Assert.False(File.Exists(clsCommon.GetFolderPath("LIVEDDM") & "LiveDDMShared.txt"))
        Dim settings As RegistryKey = Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\liveDDM\Settings")
        Assert.Equal({"(local)", "LiveDDM"}, {settings.GetValue("servername"), settings.GetValue("dbname")})
        ' Shortcuts are read as plain text. The first line holds the target path, and in the
        ' uninstall shortcut the second line holds the description.
        Assert.Equal(drive & "\program files\liveddm\Starter.exe", File.ReadAllLines(home & "desktop\LiveDDM.lnk")(0))
        Assert.True(File.Exists(home & "start menu\programs\LiveDDM\LiveDDM.lnk"))
        Assert.Equal("Uninstall LiveDDM", File.ReadAllLines(home & "start menu\programs\LiveDDM\Uninstall.lnk")(1))
        Assert.False(File.Exists(home & "desktop\UpdateWiz.lnk"))
        Dim addRemove As RegistryKey = Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM")
        Assert.Equal("LiveDDM", addRemove.GetValue("DisplayName"))
        Assert.Equal(clsCommon.GetFolderPath("SYSTEM32") & "\LiveDDMUninstaller.exe", addRemove.GetValue("UninstallString"))

        ' The uninstaller form runs in the same process, and its confirmation is answered Yes by
        ' the same answerer, so its closing message is the last text shown.
        Using uninstaller As New LiveDDMUninstaller.frmUninstaller()
            uninstaller.Show()
            uninstaller.btUninstall.PerformClick()
        End Using
        Assert.Equal("Uninstall all LiveDDM files and registry keys!", boxes.Shown.Last())
        Assert.False(Directory.Exists(clsCommon.GetFolderPath("LIVEDDM")))
        Assert.Null(Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\liveDDM"))
        Assert.Null(Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM"))
    End Sub
    <Fact>
    Public Sub ManifestEntriesFollowTheirUpdateIdAndFlags()
        Dim source As String = drive & "/source"
        Dim system32 As String = clsCommon.GetFolderPath("SYSTEM32")
        ' File versions 4.6.31308.1 and 4.6.28619.1: they differ past the second dot only.
        Dim newer As String = AppDomain.CurrentDomain.BaseDirectory & "System.Memory.dll"
        ' Older copies go into SYSTEM32 and newer copies into the source folder. Whether an older
        ' file is overwritten therefore depends only on each entry's flags.
        Dim older As String = AppDomain.CurrentDomain.BaseDirectory & "System.Buffers.dll"
        Directory.CreateDirectory(source)
        For Each name As String In {"replaced.dll", "pinned.dll", "shared.dll"}
            File.Copy(newer, source & "/" & name)
            File.Copy(older, system32 & name)
        Next
        File.WriteAllText(source & "/unversioned.txt", "new")
        File.WriteAllText(system32 & "unversioned.txt", "old")
        ' A servername value already exists, so the UpdateID 2 entry can show whether an existing
        ' setting is kept.
        Registry.CurrentUser.CreateSubKey("software\VB and VBA Program Settings\liveDDM\Settings").SetValue("servername", "mine")
        ' By the asserts below, UpdateID 0 creates the folder named by Directory. UpdateID 1
        ' copies over the older file unless c5 is True. UpdateID 2 writes FileName as a setting
        ' with Directory as its value, but only where none exists yet, so servername stays "mine"
        ' while dbname is added. UpdateID 3 copies only on the later call.
        File.WriteAllText(source & "/m.xml", "<m>" &
            "<f UpdateID=""0"" FileName="""" Directory=""LIVEDDM"" c4=""False"" c5=""False""/>" &
            "<f UpdateID=""1"" FileName=""replaced.dll"" Directory=""SYSTEM32"" c4=""True"" c5=""False""/>" &
            "<f UpdateID=""1"" FileName=""pinned.dll"" Directory=""SYSTEM32"" c4=""False"" c5=""True""/>" &
            "<f UpdateID=""1"" FileName=""unversioned.txt"" Directory=""SYSTEM32"" c4=""False"" c5=""False""/>" &
            "<f UpdateID=""2"" FileName=""servername"" Directory=""(local)"" c4=""False"" c5=""False""/>" &
            "<f UpdateID=""2"" FileName=""dbname"" Directory=""LiveDDM"" c4=""False"" c5=""False""/>" &
            "<f UpdateID=""3"" FileName=""shared.dll"" Directory=""SYSTEM32"" c4=""False"" c5=""False""/></m>")

        ' With "0" as the third argument the shared file is left alone. The second call, with "1",
        ' copies it.
        form.InstallFiles(source, "m.xml", "0")

        Assert.Empty(boxes.Shown)
        Assert.True(Directory.Exists(clsCommon.GetFolderPath("LIVEDDM")))
        Assert.Equal(File.ReadAllBytes(newer), File.ReadAllBytes(system32 & "replaced.dll"))
        Assert.Equal(File.ReadAllBytes(older), File.ReadAllBytes(system32 & "pinned.dll"))
        Assert.Equal("new", File.ReadAllText(system32 & "unversioned.txt"))
        Dim settings As RegistryKey = Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\liveDDM\Settings")
        Assert.Equal({"mine", "LiveDDM"}, {settings.GetValue("servername"), settings.GetValue("dbname")})
        Assert.Equal(File.ReadAllBytes(older), File.ReadAllBytes(system32 & "shared.dll"))

        form.InstallFiles(source, "m.xml", "1")
        Assert.Equal(File.ReadAllBytes(newer), File.ReadAllBytes(system32 & "shared.dll"))
    End Sub

    <Fact>
    Public Sub WorkstationInstallThatFailsToCopyAFileIsNotReportedAsDone()
        ' A plain file sits where the program folder must be created, so installing into that
        ' folder fails.
        Directory.CreateDirectory(drive & "\PROGRAM FILES")
        File.WriteAllText(drive & "\PROGRAM FILES\LIVEDDM", "a file where the program folder goes")
        ' The click runs with WorkStation selected. Exactly one box appears, naming LIVEDDM, the
        ' success question never shows, and the form stays open.
        form.btnNext.PerformClick()
        Assert.DoesNotContain("LiveDDM Successfully installed!do you wish to run the Starter?", boxes.Shown)
        Assert.Contains("LIVEDDM", boxes.Shown.Single())
        Assert.False(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub MissingManifestIsReportedThroughTheFailureFlag()
        ' sLiveDDMBZ is shared and keeps its value across tests, so it is cleared first. That way
        ' a True afterwards can only come from this call.
        clsCommon.sLiveDDMBZ = False
        ' The drive folder holds no none.xml, so loading the manifest fails and the box text names
        ' the missing file.
        form.InstallFiles(drive, "none.xml", "0")
        Assert.True(clsCommon.sLiveDDMBZ)
        Assert.Contains("none.xml", boxes.Shown.Single())
    End Sub
End Class
