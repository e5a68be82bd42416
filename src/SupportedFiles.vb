' Decides whether a file is one of the recognised formats by picking candidate signatures from its
' extension and comparing them with the file's bytes at a fixed offset. IsSupportedFile tries the
' candidates in order through ReadHeader. It records the last type it tried in the shared module
' field fileType, which becomes UnSupported when nothing matched, so callers read fileType only
' after the call.
Imports System.IO

Module SupportedFiles
    ''' <summary>
    ''' These shared arrays serve only as fixed signatures; each is compared with the same number of
    ''' bytes read from the file.
    ''' </summary>
    Private Structure Headers
        Public Shared PKG() As Byte = {&H7F, &H50, &H4B, &H47}
        Public Shared PBP() As Byte = {&H0, &H50, &H42, &H50}
        Public Shared PTF() As Byte = {&H0, &H50, &H54, &H46}
        Public Shared PSP() As Byte = {&H7E, &H50, &H53, &H50}
        Public Shared ELF() As Byte = {&H7F, &H45, &H4C, &H46}
        Public Shared PGD() As Byte = {&H0, &H50, &H47, &H44}
        Public Shared SFO() As Byte = {&H0, &H50, &H53, &H46}
        Public Shared EDAT() As Byte = {&H0, &H50, &H53, &H50, &H45, &H44, &H41, &H54}
        Public Shared PSPGAME() As Byte = {&H50, &H53, &H50, &H20, &H47, &H41, &H4D, &H45}
        Public Shared UMDVIDEO() As Byte = {&H55, &H4D, &H44, &H20, &H56, &H49, &H44, &H45, &H4F}
        Public Shared UMDMUSIC() As Byte = {&H55, &H4D, &H44, &H20, &H4D, &H55, &H53, &H49, &H43}
    End Structure

    Public Enum FileTypes
        PKG
        PBP
        PTF
        PSP
        ELF
        PGD
        EDAT
        SFO
        PSPGAME
        UMDVIDEO
        UMDMUSIC
        UnSupported
    End Enum

    ''' <summary>
    ''' Holds the outcome of the most recent IsSupportedFile call and is overwritten by every call.
    ''' </summary>
    Public fileType As FileTypes

    Public Function IsSupportedFile(input As String) As Boolean
        If Not File.Exists(input) Then
            Throw New FileNotFoundException()
        End If
        ' Lowercasing makes the extension test case-insensitive; a name without an extension falls
        ' through to Case Else.
        Dim ext As String = IO.Path.GetExtension(input).ToLower()
        Dim result As Boolean = False
        Select Case ext
            Case ".pkg"
                result = ReadHeader(input, Headers.PKG)
                fileType = FileTypes.PKG
            Case ".pbp"
                result = ReadHeader(input, Headers.PBP)
                fileType = FileTypes.PBP
            Case ".iso"
                ' The three disc signatures are tried in turn at offset 32776, and the first match
                ' ends the chain; for example a file matching only Headers.UMDVIDEO fails the
                ' first test, passes the second and leaves fileType as UMDVIDEO.
                result = ReadHeader(input, Headers.PSPGAME, 32776)
                fileType = FileTypes.PSPGAME
                If result = False Then
                    result = ReadHeader(input, Headers.UMDVIDEO, 32776)
                    fileType = FileTypes.UMDVIDEO
                End If
                If result = False Then
                    result = ReadHeader(input, Headers.UMDMUSIC, 32776)
                    fileType = FileTypes.UMDMUSIC
                End If
            Case ".edat", ".dat", ".pgd"
                result = ReadHeader(input, Headers.EDAT)
                fileType = FileTypes.EDAT
                If result = False Then
                    result = ReadHeader(input, Headers.PGD)
                    fileType = FileTypes.PGD
                End If
            Case ".ptf"
                result = ReadHeader(input, Headers.PTF)
                fileType = FileTypes.PTF
            Case ".bin"
                result = ReadHeader(input, Headers.PSP)
                fileType = FileTypes.PSP
            Case ".elf"
                result = ReadHeader(input, Headers.ELF)
                fileType = FileTypes.ELF
            Case ".sfo"
                result = ReadHeader(input, Headers.SFO)
                fileType = FileTypes.SFO
            Case Else
                ' Any other extension is tested as ELF first and then as PSP.
                result = ReadHeader(input, Headers.ELF)
                fileType = FileTypes.ELF
                If result = False Then
                    result = ReadHeader(input, Headers.PSP)
                    fileType = FileTypes.PSP
                End If
        End Select
        If result = False Then
            fileType = FileTypes.UnSupported
        End If
        Return result
    End Function

    Private Function ReadHeader(input As String, hbytes As Byte(), Optional seekpos As Long = 0) As Boolean
        ' Disposing the BinaryReader closes the file stream that was opened through the
        ' StreamReader.
        Using br = New BinaryReader(New StreamReader(input).BaseStream)
            br.BaseStream.Seek(seekpos, SeekOrigin.Begin)
            ' Equal Base64 strings mean equal bytes; a file shorter than seekpos plus the
            ' signature length yields fewer bytes, so the strings differ and the result is False.
            Dim header_base64 As String = Convert.ToBase64String(br.ReadBytes(hbytes.Length))
            If header_base64 = Convert.ToBase64String(hbytes) Then
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Identical references, including two Nothing values, count as equal; a single Nothing or a
    ''' length difference does not, and otherwise every byte must match.
    ''' </summary>
    Private Function ArraysEqual(first As Byte(), second As Byte()) As Boolean
        If first Is second Then
            Return True
        End If
        If first Is Nothing OrElse second Is Nothing Then
            Return False
        End If
        If first.Length <> second.Length Then
            Return False
        End If
        For i As Integer = 0 To first.Length - 1
            If first(i) <> second(i) Then
                Return False
            End If
        Next
        Return True
    End Function
End Module
