Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text

' Stand-in for SQL-DMO's Application object (COM, not to be had off Windows). Only the server
' list: it asks the SQL Server Browser of this machine with the unicast enumeration request and
' lists each instance in the answer as "SERVER\INSTANCE". No answer gives an empty list.
<ProgId("SQLDMO.Application")>
Public Class Application
    Public Function ListAvailableSQLServers() As Collection
        Dim servers As New Collection
        Using udp As New UdpClient()
            udp.Client.ReceiveTimeout = 1000
            udp.Send(New Byte() {3}, 1, New IPEndPoint(IPAddress.Loopback, 1434))
            Dim answer As Byte()
            Try
                answer = udp.Receive(Nothing)
            Catch ex As SocketException
                Return servers
            End Try
            ' 05, a two-byte length, then records "ServerName;S;InstanceName;I;...;;".
            Dim records As String() = Encoding.ASCII.GetString(answer, 3, answer.Length - 3).Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
            For Each record As String In records
                Dim fields As String() = record.Split(";"c)
                servers.Add(fields(Array.IndexOf(fields, "ServerName") + 1) & "\" & fields(Array.IndexOf(fields, "InstanceName") + 1))
            Next
        End Using
        Return servers
    End Function
End Class
