' Runs SQL Server commands against dbConnectionString: the caller sets it and either sqlCommand or
' StoreProcedureName with ParamtersArray, then calls one of the return methods. Each method opens
' its own SqlConnection, runs, and disposes the command and connection in Finally, so no
' connection outlives a call. A SqlException is shown in a message box and sets the shared
' sLiveDDMBZ flag, and the method then returns its type's default (0, Nothing or False); other
' exception types propagate to the caller.
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Net.Mail
Public Class clsDBAccess
    Private _conn As String
    Private _sql As String
    Private _ParamArray(,) As String
    Private _spName As String

    ''' <summary>
    ''' Untyped property holding an N-by-2 String array: column 0 is a parameter name and column 1
    ''' its value, read by returnNoValuefromSQLSP.
    ''' </summary>
    Public Property ParamtersArray()
        Get
            Return _ParamArray
        End Get
        Set(ByVal Value)
            _ParamArray = Value
        End Set
    End Property
    Public Property StoreProcedureName()
        Get
            Return _spName
        End Get
        Set(ByVal Value)
            _spName = Value
        End Set
    End Property
    Public Property dbConnectionString()
        Get
            Return _conn
        End Get
        Set(ByVal Value)
            _conn = Value
        End Set
    End Property
    Public Property sqlCommand()
        Get
            Return _sql
        End Get
        Set(ByVal Value)
            _sql = Value
        End Set
    End Property
    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row, implicitly converted to Long; with
    ''' no rows it returns Nothing, which converts to 0, the same value returned after an error.
    ''' </summary>
    Public Function returnOneIntegerfromSQLCommand() As Long
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Try
            sqlConn = New SqlConnection(_conn)
            sqlConn.Open()
            sqlCmd = New SqlCommand(_sql, sqlConn)
            returnOneIntegerfromSQLCommand = sqlCmd.ExecuteScalar
        Catch ex As System.Data.SqlClient.SqlException
            sLiveDDMBZ = True
            MsgBox(ex.Message)
        Finally
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same as the Long variant but converted to String; no rows or an error gives Nothing.
    ''' </summary>
    Public Function returnOneStringfromSQLCommand() As String
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Try
            sqlConn = New SqlConnection(_conn)
            sqlConn.Open()
            sqlCmd = New SqlCommand(_sql, sqlConn)
            returnOneStringfromSQLCommand = sqlCmd.ExecuteScalar
        Catch ex As System.Data.SqlClient.SqlException
            sLiveDDMBZ = True
            MsgBox(ex.Message)
        Finally
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function
    Public Function returnNoValuefromSQLCommand() As Boolean
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Dim iTries As Integer = 0
        Try
1:          Try
                sqlConn = New SqlConnection(_conn)
                sqlConn.Open()
                sqlCmd = New SqlCommand(_sql, sqlConn)
                ' A timeout of 0 lets the command run with no time limit, so long scripts are not
                ' cut off.
                sqlCmd.CommandTimeout = 0
                sqlCmd.ExecuteNonQuery()
                returnNoValuefromSQLCommand = True
            Catch ex As System.Data.SqlClient.SqlException
                sLiveDDMBZ = True
                ' Error 4060 waits a second and jumps back to label 1 to rerun from a new
                ' connection, five attempts in all; the last one shows its text. Error 3634 shows
                ' its own text. Error 11 shows nothing. Every error sets sLiveDDMBZ and returns
                ' False.
                Select Case ex.Number
                    Case 3634
                        MsgBox("The Database has been in useed by another instance in the folder!")
                        Exit Try
                    Case 4060
                        ' iTries is declared outside the Try, so it keeps counting across each
                        ' jump back to the label.
                        iTries += 1
                        If iTries < 5 Then
                            System.Threading.Thread.Sleep(1000)
                            GoTo 1
                        End If
                        MsgBox(ex.Message)
                        Exit Try
                    Case 11
                        Exit Try
                    Case Else
                        MsgBox(ex.Message)
                        Exit Try
                End Select
            End Try
        Finally
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Single-attempt variant: on error 4060 it hands over to returnNoValuefromSQLCommand, which
    ''' reuses _conn and _sql and runs its retry loop, but that result is discarded, so this method
    ''' still returns False and also shows the message.
    ''' </summary>
    Public Function returnNoValuefromSQLCommand1() As Boolean
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Try
            Try
                sqlConn = New SqlConnection(_conn)
                sqlConn.Open()
                sqlCmd = New SqlCommand(_sql, sqlConn)
                sqlCmd.CommandTimeout = 0
                sqlCmd.ExecuteNonQuery()
                returnNoValuefromSQLCommand1 = True
            Catch ex As System.Data.SqlClient.SqlException
                sLiveDDMBZ = True
                If ex.Number = 4060 Then
                    returnNoValuefromSQLCommand()
                End If
                If ex.Number <> 11 Then
                    MsgBox(ex.Message)
                End If
                Exit Try
            End Try
        Finally
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function
    Public Function returnNoValuefromSQLSP() As Boolean
        Dim sqlConn As SqlConnection
        Dim sqlCmd As SqlCommand
        Try
            Dim i As Integer
            Try
                sqlConn = New SqlConnection(_conn)
                sqlConn.Open()
                sqlCmd = New SqlCommand
                With sqlCmd
                    .CommandText = _spName
                    ' UBound gives the upper bound of the first dimension, so every row becomes a
                    ' parameter: {{"@Id","5"}} adds @Id with value "5". ParamtersArray must be
                    ' assigned before the call.
                    For i = 0 To UBound(_ParamArray)
                        .Parameters.Add(_ParamArray(i, 0), _ParamArray(i, 1))
                    Next
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .ExecuteNonQuery()
                End With
                returnNoValuefromSQLSP = True
            Catch ex As System.Data.SqlClient.SqlException

                sLiveDDMBZ = True

                MsgBox(ex.Message)
                Exit Try
            End Try
        Finally
            If sqlCmd IsNot Nothing Then
                sqlCmd.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Fill adds one DataTable per result set of _sql; since the connection is already open, Fill
    ''' leaves it open and the Finally closes it. On a SqlException the result is Nothing.
    ''' </summary>
    Public Function returnfromSQLCommand() As DataSet
        Dim sqlConn As SqlConnection
        Dim sqlAdap As SqlDataAdapter
        Try
            sqlConn = New SqlConnection(_conn)
            sqlConn.Open()
            sqlAdap = New SqlDataAdapter(_sql, sqlConn)
            Dim ds As New DataSet
            sqlAdap.Fill(ds)
            returnfromSQLCommand = ds
        Catch ex As System.Data.SqlClient.SqlException
            sLiveDDMBZ = True
            MsgBox(ex.Message)
        Finally
            If sqlAdap IsNot Nothing Then
                sqlAdap.Dispose()
            End If
            sqlConn.Close()
            sqlConn.Dispose()
        End Try
    End Function

End Class
