''' <summary>
''' Turns bytes into hex text and back, two upper-case digits a byte with no separators, so that
''' {&amp;H42, &amp;H75} and "4275" stand for each other.
''' </summary>
Module BytesHexConverter

    Public Function BytesToHexString(ByVal bytes As Byte()) As String
        Return BitConverter.ToString(bytes).Replace("-", String.Empty)
    End Function

    Public Function HexStringToBytes(ByVal hexString As String) As Byte()
        Dim bytes(hexString.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            bytes(i) = Convert.ToByte(hexString.Substring(i * 2, 2), 16)
        Next
        Return bytes
    End Function

End Module
