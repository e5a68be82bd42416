' Reads a PBP container from a stream or file: LoadPbp checks the signature, reads the version and
' an eight-entry offset table, and fills two dictionaries that map each section name to its offset
' and to a size derived from the next offset. The lookup members only read those dictionaries.
' SeekPbp and ReadBytes move and read the shared PbpStream, which the instance holds until Dispose
' or ClosePbp.
Imports System.IO

Public Class Pbp
    Implements IDisposable

    ''' <summary>
    ''' Each value doubles as an index into Names, so the order here must match that array entry for
    ''' entry.
    ''' </summary>
    Public Enum DataType As Integer
        ParamSfo = 0
        Icon0Png = 1
        Icon1Pmf = 2
        Pic0Png = 3
        Pic1Png = 4
        Snd0At3 = 5
        PspData = 6
        PsarData = 7
    End Enum

    Private ReadOnly PbpMagic As UInteger = &H50425000UI  ' \0PBP'
    Private PbpVersion As Integer
    Private PbpSize As Long
    ''' <summary>
    ''' Both maps are filled once by LoadPbp and never cleared, so loading the same instance twice
    ''' makes Dictionary.Add throw on the first repeated name.
    ''' </summary>
    Private PbpFiles As New Dictionary(Of String, Integer)
    Private PbpFilesSize As New Dictionary(Of String, Long)
    Private ReadOnly Names() As String = New String() {"param.sfo", "icon0.png", "icon1.pmf", "pic0.png", "pic1.png", "snd0.at3", "psp.data", "psar.data"}

    Public PbpStream As Stream

    Public Sub Dispose() Implements IDisposable.Dispose
        PbpStream.Dispose()
    End Sub


    Public Sub LoadPbp(PbpStrm As Stream, Pos As Long)
        PbpStrm.Seek(Pos, SeekOrigin.Begin)
        PbpStream = PbpStrm
        Dim buf As Byte() = New Byte(3) {}
        PbpStream.Read(buf, 0, buf.Length)
        If BitConverter.ToUInt32(buf, 0) <> PbpMagic Then
            Throw New Exception("Not a PBP file!")
        End If
        PbpStream.Read(buf, 0, buf.Length)
        PbpVersion = byteArrayToLittleEndianInteger(buf)
        ' Size is measured from Pos rather than from the stream start, so the section offsets are
        ' used as positions relative to the start of the PBP.
        PbpSize = PbpStrm.Length() - Pos
        ' The offset table follows the signature and version, at Pos + 8.
        Dim currOffset As Long = Pos + 8
        For i As Integer = 0 To 7
            PbpStream.Seek(currOffset, SeekOrigin.Begin)
            PbpStream.Read(buf, 0, buf.Length)
            PbpFiles.Add(Names(i), BitConverter.ToUInt32(buf, 0))
            currOffset += 4
        Next
        ' Each section ends where the next begins, and the last runs to the end of the stream; for
        ' example psp.data at 0x1000, psar.data at 0x5000 and Size 0x9000 give sizes of 0x4000 and
        ' 0x4000.
        For i As Integer = 0 To 7
            If i = 7 Then
                PbpFilesSize.Add(Names(i), PbpSize - PbpFiles(Names(i)))
            Else
                PbpFilesSize.Add(Names(i), PbpFiles(Names(i + 1)) - PbpFiles(Names(i)))
            End If
        Next
        ' Leaves the stream at absolute position 0, so callers position it with SeekPbp before
        ' calling ReadBytes.
        PbpStream.Seek(0, SeekOrigin.Begin)
    End Sub

    Public Sub LoadPbp(Pbp As String)
        PbpStream = New FileStream(Pbp, FileMode.Open, FileAccess.Read, FileShare.Read)
        LoadPbp(PbpStream, 0)
    End Sub


    Public Sub SeekPbp(seekOffset As Long, origin As SeekOrigin)
        PbpStream.Seek(seekOffset, origin)
    End Sub


    Public Sub ReadBytes(buffer As Byte())
        PbpStream.Read(buffer, 0, buffer.Length)
    End Sub

    Public Sub ClosePbp()
        PbpStream.Close()
        PbpStream.Dispose()
    End Sub

    Public Function ContainsKey(Type As DataType) As Boolean
        Return PbpFiles.ContainsKey(Names(Type))
    End Function


    Public Function ContainsKey(Key As String) As Boolean
        Return PbpFiles.ContainsKey(Key)
    End Function

    Public Function FileOffset(Type As DataType) As Integer
        Return PbpFiles(Names(Type))
    End Function

    Public Function FileOffset(Key As String) As Integer
        Return PbpFiles(Key)
    End Function

    Public Function FileSize(Type As DataType) As Long
        Return PbpFilesSize(Names(Type))
    End Function

    Public Function FileSize(Key As String) As Long
        Return PbpFilesSize(Key)
    End Function

    Public ReadOnly Property Version As Integer
        Get
            Return PbpVersion
        End Get
    End Property

    Public ReadOnly Property Size As Long
        Get
            Return PbpSize
        End Get
    End Property

    ''' <summary>
    ''' Assembles the first four bytes low byte first, so 01 00 00 00 gives 1 and 00 00 01 00 gives
    ''' 65536.
    ''' </summary>
    Private Function byteArrayToLittleEndianInteger(bits As Byte()) As Integer
        Dim number As Integer = bits(0)
        number = number Or (CInt(bits(1)) << 8)
        number = number Or (CInt(bits(2)) << 16)
        number = number Or (CInt(bits(3)) << 24)
        Return number
    End Function
End Class
