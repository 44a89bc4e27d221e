''' <summary>
''' Tests Process.Run and RunWithOutput through sh. When waiting, Run returns the child's exit code,
''' and it throws Win32Exception for a missing command. When not waiting, it returns 0 at once, and
''' the test then polls up to 30 seconds for the file the child touches. RunWithOutput returns
''' standard output with its trailing line feed.
''' </summary>
Public Class ProcessTests

    <Fact>
    Public Sub RunReturnsTheExitCodeWhenWaiting()
        Assert.Equal(3, Process.Run("sh", "-c ""exit 3""", True, True))
        Assert.Throws(Of ComponentModel.Win32Exception)(Function() Process.Run("no-such-command", "", True, True))
    End Sub

    <Fact>
    Public Sub RunReturnsAtOnceWhenNotWaiting()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Assert.Equal(0, Process.Run("sh", "-c ""sleep 1; touch " & path & """", True, False))
        Assert.False(IO.File.Exists(path))
        Dim deadline As Date = Date.Now.AddSeconds(30)
        While Not IO.File.Exists(path) AndAlso Date.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Assert.True(IO.File.Exists(path))
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub RunWithOutputReturnsStandardOutput()
        Assert.Equal("hello" & vbLf, Process.RunWithOutput("sh", "-c ""echo hello""", True))
    End Sub

End Class
