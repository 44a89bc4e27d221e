''' <summary>
''' Makes a reversible text encoding: the UTF-8 bytes of the input become Base64, prefixed by two
''' hex characters derived from the first character's ANSI code. DecryptString drops that prefix
''' unread, so decoding depends only on the Base64 part.
''' </summary>
Public Class Encryption

    ''' <summary>
    ''' Registers the code-page encodings so that ANSI code pages are available to Asc in
    ''' EncryptString.
    ''' </summary>
    Shared Sub New()
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    End Sub

    Public Shared Function EncryptString(ByVal theString As String) As String
        Dim vSecure As String = Base64Encode(theString)
        Dim chrStart As Char = Left(theString, 1)
        ' For example, "A" has Asc 65, which gives the prefix "41". A code below 16, such as 9,
        ' gives "9", which is padded to "9E". Longer hex codes keep only their first two digits.
        Dim vStart As String = Hex(Asc(chrStart))
        If vStart.Length > 2 Then
            vStart = Microsoft.VisualBasic.Left(vStart, 2)
        ElseIf vStart.Length < 2 Then
            vStart = vStart.PadRight(2, "E")
        End If
        Return vStart & vSecure
    End Function

    Public Shared Function DecryptString(ByVal theString As String) As String
        ' Strips exactly two leading characters without checking them. Input shorter than two
        ' characters makes the Right length negative, which throws.
        theString = Microsoft.VisualBasic.Right(theString, theString.Length - 2)
        Dim vSecure As String = Base64Decode(theString)
        Return vSecure
    End Function

    Private Shared Function Base64Encode(ByVal sData As String) As String
        ' Takes a string and returns the base64 of the string
        Dim aryBytes(sData.Length - 1) As Byte
        aryBytes = System.Text.Encoding.UTF8.GetBytes(sData)
        Dim sBase64 As String = System.Convert.ToBase64String(aryBytes)
        Return sBase64
    End Function

    Private Shared Function Base64Decode(ByVal sData As String) As String
        Dim iCharCount As Integer
        Dim encDecoder As New System.Text.UTF8Encoding
        Dim decDecoder As System.Text.Decoder = encDecoder.GetDecoder
        Dim aryByteData As Byte()
        aryByteData = System.Convert.FromBase64String(sData)
        ' Counts the characters first so the array is sized exactly before GetChars fills it.
        iCharCount = decDecoder.GetCharCount(aryByteData, 0, aryByteData.Length)
        Dim aryCharData(iCharCount - 1) As Char
        decDecoder.GetChars(aryByteData, 0, aryByteData.Length, aryCharData, 0)
        Dim sRet As String = New String(aryCharData)
        Return sRet
    End Function

End Class
