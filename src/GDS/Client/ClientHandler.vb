Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

Namespace GDS.Client
    ''' <summary>
    ''' Keeps the connected clients under their IP (the remote address alone, no port) and reads
    ''' each one on a background thread.
    ''' </summary>
    Public Class ClientHandler
        Public Event ClientMessage(ByVal IP As String, ByVal data As Object)
        Public Event ClientError(ByVal IP As String, ByVal ErrorData As Exception)
        Public Event Logging(ByVal logMessage As String)

        Private Clients As New Dictionary(Of String, TcpClient)

        Public Sub AcceptClient(ByVal client As TcpClient)
            Dim IP As String = CType(client.Client.RemoteEndPoint, IPEndPoint).Address.ToString()
            SyncLock Clients
                Clients(IP) = client
            End SyncLock
            Dim Reader As New Thread(Sub() ReadClient(IP, client)) With {.IsBackground = True}
            Reader.Start()
        End Sub

        ''' <summary>
        ''' Raises ClientMessage for each object the client sends, until it closes the connection.
        ''' A failed read, or a ClientMessage handler that throws, raises ClientError. Either way the
        ''' client is dropped.
        ''' </summary>
        Private Sub ReadClient(ByVal IP As String, ByVal client As TcpClient)
            Try
                Dim Formatter As New BinaryFormatter
                ' A readable socket with nothing to read has been closed by the client.
                While client.Client.Poll(-1, SelectMode.SelectRead) AndAlso client.Client.Available > 0
                    RaiseEvent ClientMessage(IP, Formatter.Deserialize(client.GetStream()))
                End While
                RaiseEvent Logging(String.Format("{0} has disconnected.", IP))
            Catch ex As Exception
                RaiseEvent ClientError(IP, ex)
            Finally
                SyncLock Clients
                    ' The same IP may have connected again meanwhile.
                    If Clients.ContainsKey(IP) AndAlso Clients(IP) Is client Then Clients.Remove(IP)
                End SyncLock
                client.Close()
            End Try
        End Sub

        Public Sub SendSpecificMessage(ByVal IP As String, ByVal data As Object)
            Dim Client As TcpClient = Nothing
            SyncLock Clients
                If Not Clients.TryGetValue(IP, Client) Then Return
            End SyncLock
            SyncLock Client
                Dim Formatter As New BinaryFormatter
                Formatter.Serialize(Client.GetStream(), data)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Sends the message to every client when its Recipient is empty, else to that IP alone.
        ''' </summary>
        Public Sub SendChatMessage(ByVal message As DLL.ChatMessage)
            If String.IsNullOrEmpty(message.Recipient) Then
                For Each IP As String In ReturnIPList()
                    SendSpecificMessage(IP, message)
                Next
            Else
                SendSpecificMessage(message.Recipient, message)
            End If
        End Sub

        Public Function ReturnIPList() As List(Of String)
            SyncLock Clients
                Return New List(Of String)(Clients.Keys)
            End SyncLock
        End Function
    End Class
End Namespace
