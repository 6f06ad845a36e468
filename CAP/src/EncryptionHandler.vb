Public Class EncryptionHandler
    ''' <summary>
    ''' Returns hex text with two digits per encrypted byte. The text is trimmed first, so leading
    ''' and trailing spaces do not survive a round trip.
    ''' </summary>
    Public Shared Function EncryptString(ByVal sText As String, ByVal sKey As String) As String
        Dim EncStr As String
        Dim sInt As Long
        Dim enc As clsEncryption
        Dim bText() As Byte
        Dim bKey() As Byte
        Dim bEncrypted() As Byte

        'Pass original string back if key is empty
        If Len(sKey) = 0 Or Len(Trim$(sText)) = 0 Then
            EncryptString = sText
            Exit Function
        End If

        'Create new instance of the encryption class
        enc = New clsEncryption

        'Convert string to byte array
        bText = StrToByteArray(Trim$(sText))
        ' Text and key both become UTF-16 bytes, two per character.
        bKey = StrToByteArray(sKey)

        'Encrypt data
        bEncrypted = enc.EncryptData((bText), bKey)
        ' Each byte is padded to two digits, so 10 becomes "0A" and 255 stays "FF". The output is
        ' twice the encrypted length.
        EncStr = ""
        'Convert Encrypted byte array to normal string
        For sInt = 0 To UBound(bEncrypted)
            'Use hex format to avoid characters that can not be cut and paste
            EncStr = EncStr & Microsoft.VisualBasic.Right$("0" & Microsoft.VisualBasic.Hex$(bEncrypted(sInt)), 2)
        Next

        enc = Nothing

        EncryptString = EncStr
    End Function
    Public Shared Function DecryptString(ByVal sText As String, ByVal sKey As String) As String
        Dim DecrStr As String
        Dim sInt As Long
        Dim sBytes() As Byte
        Dim bKey() As Byte
        Dim iLen As Long
        Dim dec As clsEncryption
        Dim bData() As Byte

        'Pass original string back if parameters omitted
        If Len(Trim$(sText)) = 0 Or Len(sKey) = 0 Then
            ' As in EncryptString, only a zero-length key counts as empty here, and the input comes
            ' back unchanged.
            DecryptString = sText
            Exit Function
        End If

        'Create new instance of the encryption class
        dec = New clsEncryption

        DecrStr = Trim$(sText)
        bKey = StrToByteArray(sKey)
        'Decrypt the string using the specified key

        iLen = Len(DecrStr)

        ' The input must be an even-length hex string. Each pair fills index sInt \ 2, so
        ' positions 1, 3 and 5 give 0, 1 and 2. An odd length overruns the array, and a non-hex
        ' pair fails in CByte.
        ReDim sBytes(iLen \ 2 - 1)
        'Convert the string passed to a Byte array
        For sInt = 1 To iLen Step 2
            sBytes(sInt \ 2) = CByte("&H" & Mid$(DecrStr, sInt, 2))
        Next
        bData = dec.DecryptData(sBytes, bKey)
        'Convert resulting byte array to string
        dec = Nothing
        ' The decoded text is trimmed as well, matching the trim done before encryption.
        DecryptString = Trim$(ByteArrayToStr(bData))
    End Function
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()

        Dim encoding As New System.Text.UnicodeEncoding
        Return encoding.GetBytes(str)

    End Function
    Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String

        Dim encoding As New System.Text.UnicodeEncoding
        Return encoding.GetString(dBytes)

    End Function
End Class
