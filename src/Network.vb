''' <summary>
''' Opens a TCP connection but gives up after a set time. A fresh instance holds the shared state
''' between the waiting caller and the connect callback: a success flag, the captured exception, and
''' an event. The callback always signals the event, so the caller wakes at completion or at the
''' timeout.
''' </summary>
Public Class Network

    Private socketexception As Exception
    Private IsConnectionSuccessful As Boolean = False
    Private TimeoutObject As New Threading.ManualResetEvent(False)

    Public Shared Function TCPConnectWithTimeout(ByVal hostName As String, ByVal portNumber As Integer, ByVal timeoutMSec As Integer) As System.Net.Sockets.TcpClient
        ' A new instance per call keeps concurrent connects from sharing flags or events.
        Dim state As New Network

        Dim tcpclient As System.Net.Sockets.TcpClient = New System.Net.Sockets.TcpClient()
        tcpclient.BeginConnect(hostName, portNumber, New AsyncCallback(AddressOf state.CallBackMethod), tcpclient)

        ' On timeout the client is closed and TimeoutException is thrown. A callback that arrives
        ' later only updates this discarded state.
        If state.TimeoutObject.WaitOne(timeoutMSec, False) Then
            If state.IsConnectionSuccessful Then
                Return tcpclient
            Else
                tcpclient.Close()
                ' Rethrows the exception captured in the callback, so the caller sees the real
                ' connect failure.
                Throw state.socketexception
            End If
        Else
            tcpclient.Close()
            Throw New TimeoutException("Timeout Exception")
        End If
    End Function

    Private Sub CallBackMethod(ByVal asyncresult As IAsyncResult)
        Try
            IsConnectionSuccessful = False
            Dim tcpclient As Net.Sockets.TcpClient = CType(asyncresult.AsyncState, System.Net.Sockets.TcpClient)
            If Not IsNothing(tcpclient.Client) Then
                tcpclient.EndConnect(asyncresult)
                IsConnectionSuccessful = True
            End If
        Catch ex As Exception
            IsConnectionSuccessful = False
            socketexception = ex
        Finally
            ' Signals in Finally so the waiter wakes on success or failure alike.
            TimeoutObject.Set()
        End Try
    End Sub

End Class
