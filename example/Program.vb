' The library's example: calls each public class once on its arguments and prints each result.
' Arguments: text machineName command commandArguments host port
Module Program

    Sub Main(ByVal args As String())
        Dim secret As String = Encryption.EncryptString(args(0))
        Console.WriteLine("EncryptString: " & secret)
        Console.WriteLine("DecryptString: " & Encryption.DecryptString(secret))
        Console.WriteLine("IsLaptop(): " & Machine.IsLaptop())
        Console.WriteLine("IsLaptop(" & args(1) & "): " & Machine.IsLaptop(args(1)))
        Console.Write("RunWithOutput: " & Process.RunWithOutput(args(2), args(3), True))
        Console.WriteLine("Run: exit code " & Process.Run(args(2), args(3), True, True))
        Try
            Using client = Network.TCPConnectWithTimeout(args(4), CInt(args(5)), 2000)
                Console.WriteLine("TCPConnectWithTimeout: connected to " & client.Client.RemoteEndPoint.ToString())
            End Using
        Catch ex As Exception
            Console.WriteLine("TCPConnectWithTimeout: " & ex.GetType().Name & ": " & ex.Message)
        End Try
    End Sub

End Module
