Imports LiveDDMUninstaller

''' <summary>
''' Unlike the installer tests, no answerer runs from construction. Each click creates its own, so
''' boxes are answered only while a button is being pressed.
''' </summary>
Public Class UninstallerTests
    Implements IDisposable
    Private ReadOnly drive As String = NewDrive()
    Private ReadOnly form As New frmUninstaller()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Boxes whose text contains any of the given parts are answered No, and all others Yes. The
    ''' list is returned before Using disposes the answerer and still holds every text shown during
    ''' the click.
    ''' </summary>
    Private Function Click(ByVal button As Button, ByVal ParamArray answeredNo As String()) As List(Of String)
        form.Show()
        Using boxes As New MessageBoxes(answeredNo)
            button.PerformClick()
            Return boxes.Shown
        End Using
    End Function

    <Fact>
    Public Sub StartShowsTheWindowWithItsPicture()
        form.Show()
        Assert.NotNull(form.PictureBox1.Image)
        Assert.Equal("LiveDDM Uninstaller", form.Text)
    End Sub

    <Fact>
    Public Sub UninstallRemovesWhatTheListNamesThenTheSettingsShortcutsAndAddRemoveEntry()
        Dim system32 As String = GetFolderPath("SYSTEM32")
        ' By the asserts, UpdateID 1 files with c4 True are deleted, while those with c5 True are
        ' kept. The UpdateID 3 file is kept even with c4 True. UpdateID 0 entries delete the
        ' folder named by Directory, and an unknown folder key is passed over with no box and no
        ' list line.
        File.WriteAllText(system32 & "liveddmupdateinfo4uninstall.xml",
            "<r><f UpdateID=""1"" FileName=""liveddm.ocx"" Directory=""SYSTEM32"" c4=""True"" c5=""False""/>" &
            "<f UpdateID=""1"" FileName=""kept.dll"" Directory=""SYSTEM32"" c4=""False"" c5=""True""/>" &
            "<f UpdateID=""3"" FileName=""shared.dll"" Directory=""SYSTEM32"" c4=""True"" c5=""False""/>" &
            "<f UpdateID=""0"" FileName="""" Directory=""INSIDELIVE"" c4=""False"" c5=""False""/>" &
            "<f UpdateID=""0"" FileName="""" Directory=""NOSUCHKEY"" c4=""False"" c5=""False""/></r>")
        For Each name As String In {"liveddm.ocx", "kept.dll", "shared.dll"}
            File.WriteAllText(system32 & name, "")
        Next
        Directory.CreateDirectory(GetFolderPath("INSIDELIVE"))
        File.WriteAllText(GetFolderPath("INSIDELIVE") & "a.txt", "")
        Directory.CreateDirectory(drive & "\Documents and Settings\All Users\Start Menu\programs\LiveDDM")
        Directory.CreateDirectory(drive & "\Documents and Settings\All Users\desktop")
        File.WriteAllText(drive & "\Documents and Settings\All Users\desktop\liveddm.lnk", "")
        Directory.CreateDirectory(drive & "\program files\liveddm")
        Registry.CurrentUser.CreateSubKey("software\VB and VBA Program Settings\liveDDM\Settings").Close()
        Registry.LocalMachine.CreateSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM").Close()

        Dim shown As List(Of String) = Click(form.btUninstall)

        Assert.Equal({"Are you sure to remove all LiveDDM files and Registries", "Uninstall all LiveDDM files and registry keys!"}, shown)
        Assert.False(File.Exists(system32 & "liveddm.ocx"))
        Assert.True(File.Exists(system32 & "kept.dll"))
        Assert.True(File.Exists(system32 & "shared.dll"))
        Assert.False(Directory.Exists(GetFolderPath("INSIDELIVE")))
        Assert.False(Directory.Exists(drive & "\Documents and Settings\All Users\Start Menu\programs\LiveDDM"))
        Assert.False(File.Exists(drive & "\Documents and Settings\All Users\desktop\liveddm.lnk"))
        Assert.False(Directory.Exists(drive & "\program files\liveddm"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("software\VB and VBA Program Settings\liveDDM"))
        Assert.Null(Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM"))
        ' lbMessage records each removal step in order, one line for each deleted file, folder and
        ' shortcut group.
        Assert.Equal({"Delete the File:liveddm.ocx", "Delete directory:" & GetFolderPath("INSIDELIVE"), "Delete the start Menu shortcuts", "Delete the Shortcut on the desktop"},
                     form.lbMessage.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub UninstallWithoutTheListSaysSoAndExits()
        ' The fresh drive has no list file in SYSTEM32, so the uninstaller reports this and closes
        ' itself.
        Dim shown As List(Of String) = Click(form.btUninstall)
        Assert.Equal("Can not continue to uninstall because there is no Uninstall XML file", shown.Last())
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub UninstallAnsweredNoChangesNothing()
        Registry.LocalMachine.CreateSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM").Close()
        ' The part "Are you sure" makes the confirmation answered No. The Add/Remove key must then
        ' survive and the form stay open.
        Assert.Equal({"Are you sure to remove all LiveDDM files and Registries"}, Click(form.btUninstall, "Are you sure"))
        Assert.NotNull(Registry.LocalMachine.OpenSubKey("software\microsoft\windows\currentversion\uninstall\LiveDDM"))
        Assert.False(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CancelAsksThenExits()
        Assert.Equal({"Do you want to exit the uninstallation?"}, Click(form.btCancel))
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CancelAnsweredNoStays()
        ' The part "exit" matches the exit question, so it is answered No and the form must stay
        ' undisposed.
        Click(form.btCancel, "exit")
        Assert.False(form.IsDisposed)
    End Sub
End Class
