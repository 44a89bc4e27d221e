Public Class EncryptionTests

    <Fact>
    Public Sub EncryptStringStartsWithHexOfFirstCharacterAndRoundTrips()
        ' ASCII, a first character that Asc maps through the ANSI code page, and one whose hex code is padded.
        For Each pair In {({"Hello World", "48"}), ({"€uro", "80"}), ({vbTab & "x", "9E"})}
            Dim secret As String = Encryption.EncryptString(pair(0))
            Assert.StartsWith(pair(1), secret)
            Assert.Equal(pair(0), Encryption.DecryptString(secret))
        Next
    End Sub

End Class
