''' <summary>
''' Reads and writes keys and values under HKEY_CURRENT_USER: callers set RegisterPath (a subkey
''' path), RegisterKey (a value name or, for CreateSubRegisterKey, a child key name) and
''' RegisterKeyValue, then call one method, reusing one instance by resetting these properties
''' between calls. ReadRegisterKeyValue returns "None" when the path cannot be opened, which callers
''' use as an existence test. Library errors are rethrown as ArgumentException carrying only the
''' original message.
''' </summary>
Public Class clsRegistery
    Private _sRegisterPath As String
    Private _sRegisterKey As String
    Private _sRegisterKeyvalue As String
    Public Property RegisterPath() As String
        Get
            Return _sRegisterPath
        End Get
        Set(ByVal Value As String)
            _sRegisterPath = Value
        End Set
    End Property
    Public Property RegisterKey() As String
        Get
            Return _sRegisterKey
        End Get
        Set(ByVal Value As String)
            _sRegisterKey = Value
        End Set
    End Property
    Public Property RegisterKeyValue() As String
        Get
            Return _sRegisterKeyvalue
        End Get
        Set(ByVal Value As String)
            _sRegisterKeyvalue = Value
        End Set
    End Property
    ''' <summary>
    ''' Opens the key with write access even though it only reads; a missing value comes back as
    ''' Nothing, distinct from the "None" returned for a missing path.
    ''' </summary>
    Public Function ReadRegisterKeyValue() As String
        Dim objOpenkey As Microsoft.Win32.RegistryKey
        Dim vKeyValue As String
        Try
            objOpenkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_sRegisterPath.Trim(), True)
            If objOpenkey Is Nothing Then
                vKeyValue = "None"
            Else
                vKeyValue = CStr(objOpenkey.GetValue(_sRegisterKey))
                objOpenkey.Close()
            End If
            Return vKeyValue
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The parent path must already exist; CreateSubKey opens the child if it is present, so
    ''' calling this for an existing child does not fail.
    ''' </summary>
    Public Sub CreateSubRegisterKey()
        Dim objOpenkey As Microsoft.Win32.RegistryKey
        Try
            objOpenkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_sRegisterPath, True)
            objOpenkey.CreateSubKey(_sRegisterKey).Close()
            objOpenkey.Close()
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A blank path returns False without touching the registry; a missing path is created with all
    ''' its intermediate keys before the value is stored as a string.
    ''' </summary>
    Public Function WriteRegisterKeyValue() As Boolean
        Dim objOpenkey As Microsoft.Win32.RegistryKey
        Try
            If Trim(_sRegisterPath.Trim()) = "" Then
                Return False
            End If
            objOpenkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_sRegisterPath.Trim(), True)
            If objOpenkey Is Nothing Then
                objOpenkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_sRegisterPath.Trim())
            End If
            objOpenkey.SetValue(_sRegisterKey, _sRegisterKeyvalue)
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        Finally
            If objOpenkey IsNot Nothing Then objOpenkey.Close()
        End Try
    End Function
    ''' <summary>
    ''' Removes the path with all its subkeys; a missing path makes DeleteSubKeyTree throw, and that
    ''' error is rewrapped here.
    ''' </summary>
    Public Function DeleteRegisterKeyTree()
        Try
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(_sRegisterPath.Trim())
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function
End Class
