' Stand-in for the Windows Script Host shortcut classes (COM, not to be had off Windows).
' Only what the installer calls: a shortcut is written as a plain text file holding its
' target, description, icon and working folder, one per line.
Public Class WshShellClass
    Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
        Return New IWshShortcut(PathLink)
    End Function
End Class

Public Class IWshShortcut
    Private ReadOnly _fullName As String
    Public TargetPath As String
    Public Description As String
    Public IconLocation As String
    Public WorkingDirectory As String

    Friend Sub New(ByVal fullName As String)
        _fullName = fullName
    End Sub

    Public Sub Save()
        IO.File.WriteAllLines(_fullName, New String() {TargetPath, Description, IconLocation, WorkingDirectory})
    End Sub
End Class
