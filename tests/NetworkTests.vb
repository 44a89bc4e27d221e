' Network keeps shared state, so its tests stay in one class and run one after another.
Public Class NetworkTests

    <Fact>
    Public Sub ConnectsToAListener()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Using client = Network.TCPConnectWithTimeout("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port, 5000)
                Assert.True(client.Connected)
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ThrowsTheSocketExceptionWhenNobodyListens()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim ex = Assert.Throws(Of SocketException)(Function() Network.TCPConnectWithTimeout("127.0.0.1", port, 5000))
        Assert.Equal(SocketError.ConnectionRefused, ex.SocketErrorCode)
    End Sub

    <Fact>
    Public Sub ThrowsTimeoutExceptionWhenTheBacklogIsFull()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start(1)
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim clients As New List(Of TcpClient)
        Try
            ' Connections are left unaccepted, so once the backlog is full the next connect hangs.
            Assert.Throws(Of TimeoutException)(Sub()
                                                   For i As Integer = 1 To 10
                                                       clients.Add(Network.TCPConnectWithTimeout("127.0.0.1", port, 500))
                                                   Next
                                               End Sub)
        Finally
            clients.ForEach(Sub(c) c.Close())
            listener.Stop()
            ' The timed-out connect's callback still signals the shared state: let it come before the next test.
            Threading.Thread.Sleep(1000)
        End Try
    End Sub

End Class
