Imports System.Reflection

' Test helpers. A fresh folder stands for the system drive (SystemDrive), as in the README start,
' and the registry is cleared of what an earlier test installed.
Public Module Desktop
    Public Function NewDrive() As String
        Dim drive As String = Path.Combine(Path.GetTempPath(), "liveddm-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(drive, "SYSTEM32"))
        Environment.SetEnvironmentVariable("SystemDrive", drive)
        Registry.CurrentUser.DeleteSubKeyTree("software\VB and VBA Program Settings", False)
        Registry.LocalMachine.DeleteSubKeyTree("software\microsoft\windows\currentversion\uninstall\LiveDDM", False)
        Registry.LocalMachine.CreateSubKey("software\microsoft\windows\currentversion\uninstall").Close()
        Return drive
    End Function
End Module

' Answers the program's modal boxes from inside the test: a timer on the test's thread ticks in the
' box's modal loop, notes a message box's text and answers it Yes, or No where its text holds one
' of the given parts. Any other dialog is handed to Dialog. Both are done again at each tick until
' the box is gone, since a box can be seen before its modal loop starts.
Public NotInheritable Class MessageBoxes
    Implements IDisposable
    Public ReadOnly Shown As New List(Of String)
    Public Dialog As Action(Of Form)
    Private ReadOnly answeredNo As String()
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents Clock As New Timer With {.Interval = 50}

    Public Sub New(ByVal ParamArray answeredNo As String())
        Me.answeredNo = answeredNo
        Clock.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not box.Modal OrElse Not box.Visible Then Continue For
            If box.GetType().Name <> "MessageBoxForm" Then
                Dialog(box)
                Continue For
            End If
            Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            If handled.Add(box) Then Shown.Add(text)
            box.DialogResult = If(answeredNo.Any(Function(part) text.Contains(part)), DialogResult.No, DialogResult.Yes)
        Next
    End Sub

    ' Application.Exit leaves a quit message that would end the next modal loop at once.
    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
        Application.DoEvents()
    End Sub
End Class
