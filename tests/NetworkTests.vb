' Tests run one at a time: beside others, a busy thread pool can delay a connect's callback past its timeout.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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
            ' A call that waits keeps its own result while another call connects meanwhile.
            Dim waiting = Task.Run(Function() Network.TCPConnectWithTimeout("127.0.0.1", port, 2000))
            Threading.Thread.Sleep(500)
            Dim other As New TcpListener(IPAddress.Loopback, 0)
            other.Start()
            clients.Add(Network.TCPConnectWithTimeout("127.0.0.1", CType(other.LocalEndpoint, IPEndPoint).Port, 5000))
            Assert.True(clients.Last().Connected)
            Assert.Throws(Of TimeoutException)(Function() waiting.GetAwaiter().GetResult())
            other.Stop()
        Finally
            clients.ForEach(Sub(c) c.Close())
            listener.Stop()
        End Try
    End Sub

End Class
