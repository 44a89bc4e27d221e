''' <summary>
''' Starts external programs. One method optionally waits for the exit code, and the other captures
''' all of standard output.
''' </summary>
Public Class Process

    Public Shared Function Run(ByVal command As String, ByVal args As String, ByVal hidden As Boolean, ByVal wait As Boolean) As Integer

        Dim nProc As New System.Diagnostics.Process

        nProc.StartInfo.FileName = command
        nProc.StartInfo.Arguments = args
        If hidden Then
            nProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Else
            nProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        End If
        nProc.Start()
        If wait Then
            nProc.WaitForExit()
            Dim nExitCode As Integer = nProc.ExitCode
            nProc.Dispose()
            Return nExitCode
        Else
            nProc.Dispose()
            ' Without waiting the exit code is unknown, so 0 is returned as soon as the process
            ' starts.
            Return 0
        End If
    End Function

    Public Shared Function RunWithOutput(ByVal command As String, ByVal args As String, ByVal hidden As Boolean) As String
        Dim nProc As New System.Diagnostics.Process

        nProc.StartInfo.FileName = command
        nProc.StartInfo.Arguments = args
        nProc.StartInfo.RedirectStandardOutput = True
        ' Shell execution must be off for standard output to be redirected.
        nProc.StartInfo.UseShellExecute = False
        If hidden Then
            nProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Else
            nProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        End If
        nProc.Start()
        ' Reads to the end before WaitForExit, so a child that fills the output pipe cannot block
        ' forever. Standard error is not captured.
        Dim sData As String = nProc.StandardOutput.ReadToEnd()
        nProc.WaitForExit()
        nProc.Dispose()

        Return sData
    End Function

End Class
