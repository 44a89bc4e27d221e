Public Class EncryptionTests

    <Fact>
    Public Sub EncryptStringStartsWithHexOfFirstCharacterAndRoundTrips()
        ' ASCII and a first character whose hex code is padded.
        For Each pair In {({"Hello World", "48"}), ({vbTab & "x", "9E"})}
            Dim secret As String = Encryption.EncryptString(pair(0))
            Assert.StartsWith(pair(1), secret)
            Assert.Equal(pair(0), Encryption.DecryptString(secret))
        Next
    End Sub

End Class
