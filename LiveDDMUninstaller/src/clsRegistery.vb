' Wraps reading, writing and deleting under the current-user registry hive. Callers set a path, a
' value name and a value text through the properties before each call. Each method opens its key,
' acts and closes it, so no handle is held between calls. Failures are rethrown as
' ArgumentException carrying only the original message.
Imports Microsoft.Win32
Public Class clsRegistery
    Private _sRegisterPath As String
    Private _sRegisterKey As String
    Private _sRegisterKeyvalue As String

    Public Sub New()

    End Sub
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
    ''' Returns "None" when the path does not exist, and Nothing when the path exists but holds no
    ''' value of that name; the key is opened writable although it is only read.
    ''' </summary>
    Public Function ReadRegisterKeyValue() As String
        Try
            Dim regAccessor As RegistryKey
            regAccessor = Registry.CurrentUser.OpenSubKey(_sRegisterPath.Trim, True)
            If regAccessor Is Nothing Then
                Return "None"
            Else
                Dim sRtnValue As String
                sRtnValue = regAccessor.GetValue(_sRegisterKey)
                regAccessor.Close()
                Return sRtnValue
            End If
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates a child key named by RegisterKey below RegisterPath; the path must already exist,
    ''' otherwise the call on the unopened key fails and reaches the caller as ArgumentException.
    ''' </summary>
    Public Sub CreateSubRegisterKey()
        Dim regAccessor As RegistryKey
        Try
            regAccessor = Registry.CurrentUser.OpenSubKey(_sRegisterPath, True)
            Dim regNewSubKey As RegistryKey = regAccessor.CreateSubKey(_sRegisterKey)
            regNewSubKey.Close()
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        Finally
            If regAccessor IsNot Nothing Then regAccessor.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Returns False without touching the registry for a blank path; otherwise it creates the path
    ''' when missing and stores the value as a string.
    ''' </summary>
    Public Function WriteRegisterKeyValue() As Boolean
        Try

            If Trim(_sRegisterPath.Trim) = "" Then
                Return False
            End If
            '--------------firstly open registry key and check if exists--------------------

            Dim regAccessor As RegistryKey
            regAccessor = Registry.CurrentUser.OpenSubKey(_sRegisterPath.Trim, True)
            If regAccessor Is Nothing Then
                regAccessor = Registry.CurrentUser.CreateSubKey(_sRegisterPath.Trim)
            End If
            regAccessor.SetValue(_sRegisterKey, _sRegisterKeyvalue)
            regAccessor.Close()
            Return True
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes the path together with all its subkeys; a missing path makes the registry call
    ''' throw, which reaches the caller as ArgumentException.
    ''' </summary>
    Public Function DeleteRegisterKeyTree()

        Try
            Registry.CurrentUser.DeleteSubKeyTree(_sRegisterPath.Trim)
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function


End Class
