' Parses an SFO parameter table into a list of Param entries, each holding a name and its value as
' text. Both Loadsfo overloads check the header and read the table locations and entry count. For
' each 16-byte index entry they then read the name from the key table and the value from the value
' table. The stream overload measures every offset from where the stream stood, the file overload
' from the file start. GetParam, ContainsParam and ToString only read the resulting list, which
' successive loads append to.
Imports System.IO
Imports System.Text

Public Class Sfo
    ''' <summary>
    ''' Mirrors one 16-byte index entry; Load reads its fields in file order, and Loadsfo fills in
    ''' name and data afterwards.
    ''' </summary>
    Public Class Param
        Public Enum Type As Integer
            [String] = 2
            [UInt32] = 4
        End Enum

        Public nameOffset As UInt16 = 0
        Public nameType As Byte = 4
        Public dataType As Byte
        Public dataLength As UInteger = 0
        Public dataCapacity As UInt32
        Public dataOffset As UInt32

        Public name As String
        Public data As String

        Public Sub Load(br As BinaryReader)
            nameOffset = br.ReadUInt16()
            nameType = br.ReadByte()
            dataType = br.ReadByte()
            dataLength = br.ReadUInt32()
            dataCapacity = br.ReadUInt32()
            dataOffset = br.ReadUInt32()
        End Sub
    End Class

    Private paramList As New List(Of Param)

    Public Sub Loadsfo(sfoStream As Stream)
        ' Disposing the BinaryReader at the end of the Using block also closes sfoStream.
        Using br As BinaryReader = New BinaryReader(sfoStream)
            Dim oldpos As Long = br.BaseStream.Position
            If br.ReadUInt32() <> &H46535000 OrElse br.ReadUInt32() <> &H101 Then
                Throw New Exception("Not a SFO file!")
            End If
            Dim keyTableOffset As UInteger, valueTableOffset As UInteger, paramCount As UInteger
            keyTableOffset = CUInt(oldpos + br.ReadUInt32())
            valueTableOffset = CUInt(oldpos + br.ReadUInt32())
            paramCount = br.ReadUInt32()
            ' With a count of zero the upper bound is -1, so no entries are read.
            For i As Integer = 0 To CInt(paramCount - 1L)
                Dim p As Param = New Param()
                ' Index entries start right after the 0x14-byte header and sit 0x10 bytes apart.
                br.BaseStream.Seek(oldpos + &H14 + (i * &H10), SeekOrigin.Begin)
                p.Load(br)
                br.BaseStream.Seek(keyTableOffset + p.nameOffset, SeekOrigin.Begin)

                While br.ReadByte() <> 0
                End While
                ' The length excludes the terminating zero: a five-character name at offset 0x10
                ' leaves the reader at 0x16, giving 0x16 - 0x10 - 1 = 5.
                Dim nameLength As Long = br.BaseStream.Position - keyTableOffset - p.nameOffset - 1
                br.BaseStream.Seek(keyTableOffset + p.nameOffset, SeekOrigin.Begin)
                p.name = Encoding.UTF8.GetString(br.ReadBytes(CInt(nameLength)))
                br.BaseStream.Seek(valueTableOffset + p.dataOffset, SeekOrigin.Begin)
                If p.dataType = Param.Type.UInt32 Then
                    p.data = br.ReadUInt32().ToString()
                ElseIf p.dataType = Param.Type.String Then
                    ' dataLength counts a trailing zero, which is dropped; a dataLength of 0
                    ' yields a count of -1, which ReadBytes rejects.
                    p.data = Encoding.UTF8.GetString(br.ReadBytes(CInt(p.dataLength) - 1))
                Else
                    ' Types other than String and UInt32 keep no value, so ContainsParam later
                    ' reports them as absent.
                    p.data = Nothing
                End If
                paramList.Add(p)
            Next
        End Using
    End Sub

    Public Sub Loadsfo(sfoFile As String)
        Using br As BinaryReader = New BinaryReader(File.OpenRead(sfoFile))

            If br.ReadUInt32() <> &H46535000 OrElse br.ReadUInt32() <> &H101 Then
                Throw New Exception("Not a SFO file!")
            End If
            Dim keyTableOffset As UInteger, valueTableOffset As UInteger, paramCount As UInteger
            keyTableOffset = br.ReadUInt32()
            valueTableOffset = br.ReadUInt32()
            paramCount = br.ReadUInt32
            For i As Integer = 0 To CInt(paramCount - 1L)
                Dim p As Param = New Param()
                br.BaseStream.Seek(&H14 + (i * &H10), SeekOrigin.Begin)
                p.Load(br)
                br.BaseStream.Seek(keyTableOffset + p.nameOffset, SeekOrigin.Begin)
                While br.ReadByte() <> 0
                End While
                Dim nameLength As Long = br.BaseStream.Position - keyTableOffset - p.nameOffset - 1
                br.BaseStream.Seek(keyTableOffset + p.nameOffset, SeekOrigin.Begin)
                p.name = Encoding.UTF8.GetString(br.ReadBytes(CInt(nameLength)))
                br.BaseStream.Seek(valueTableOffset + p.dataOffset, SeekOrigin.Begin)
                If p.dataType = Param.Type.UInt32 Then
                    p.data = br.ReadUInt32().ToString()
                ElseIf p.dataType = Param.Type.String Then
                    p.data = Encoding.UTF8.GetString(br.ReadBytes(CInt(p.dataLength) - 1))
                Else
                    p.data = Nothing
                End If
                paramList.Add(p)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Matches names case-insensitively and returns the first hit; a miss returns a blank Param
    ''' whose name and data are Nothing, rather than Nothing itself.
    ''' </summary>
    Public Function GetParam(name As String) As Param
        For Each p As Param In paramList
            If p.name.ToUpper() = name.ToUpper() Then Return p
        Next
        Return New Param()
    End Function

    Public Function ContainsParam(name As String) As Boolean
        Try
            ' The bare Catch turns the NullReferenceException from a Nothing data value into
            ' False; blank or whitespace-only strings also give False.
            If GetParam(name).data.Trim() <> "" Then
                Return True
            End If
        Catch
        End Try
        Return False
    End Function

    Public Overrides Function ToString() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim p As Param

        For Each p In paramList
            sb.Append(FormatSeparators(p.name)).Append(" : ").Append(p.data).AppendLine()
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Pads with spaces up to 16 characters, so TITLE gains 11 spaces; longer names are returned
    ''' unchanged.
    ''' </summary>
    Private Function FormatSeparators(str As String) As String
        Dim sb As StringBuilder = New StringBuilder()
        sb.Append(str)
        While sb.ToString().Length < 16
            sb.Append(" ")
        End While
        Return sb.ToString()
    End Function
End Class
