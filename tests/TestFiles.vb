<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main form, created and loaded once as the program does it: EmbeddedAssembly keeps what
''' it loads for the whole process and refuses the same assembly twice.
''' </summary>
Public Class FormFixture
    Public ReadOnly Form As MainForm

    Public Sub New()
        File.Delete(TestFiles.Readme)
        Form = Global.BubbleCreator.My.MyProject.Forms.MainForm
        Form.Show()
    End Sub
End Class

<CollectionDefinition("MainForm")>
Public Class MainFormCollection
    Implements ICollectionFixture(Of FormFixture)
End Class

''' <summary>
''' Makes the files that the tests feed the program, in a folder of their own.
''' </summary>
Module TestFiles
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "BubbleCreatorTests", Guid.NewGuid().ToString("N"))).FullName
    Public ReadOnly Readme As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "readme.txt")

    Public Function Save(ByVal name As String, ByVal data As Byte()) As String
        Dim filePath As String = Path.Combine(Folder, name)
        File.WriteAllBytes(filePath, data)
        Return filePath
    End Function

    Public Function Png(ByVal width As Integer, ByVal height As Integer, ByVal fill As Color, Optional ByVal format As Imaging.ImageFormat = Nothing) As Byte()
        Using image As New Bitmap(width, height), g As Graphics = Graphics.FromImage(image), stream As New MemoryStream()
            g.Clear(fill)
            image.Save(stream, If(format, Imaging.ImageFormat.Png))
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A parameter file with two strings: the 0x14-byte header, two 16-byte entries, the key table
    ''' and the value table.
    ''' </summary>
    Public Function Sfo(ByVal title As String, ByVal discId As String) As Byte()
        Dim keys As Byte() = Encoding.ASCII.GetBytes("DISC_ID" & vbNullChar & "TITLE" & vbNullChar)
        Dim values As Byte()() = {Encoding.UTF8.GetBytes(discId & vbNullChar), Encoding.UTF8.GetBytes(title & vbNullChar)}
        Using stream As New MemoryStream(), writer As New BinaryWriter(stream)
            writer.Write(&H46535000UI)
            writer.Write(&H101UI)
            writer.Write(CUInt(&H34))
            writer.Write(CUInt(&H34 + keys.Length))
            writer.Write(2UI)
            Dim nameOffsets As UShort() = {0US, 8US}
            Dim dataOffset As UInteger = 0
            For i As Integer = 0 To 1
                writer.Write(nameOffsets(i))
                writer.Write(CByte(4))
                writer.Write(CByte(2))
                writer.Write(CUInt(values(i).Length))
                writer.Write(CUInt(values(i).Length))
                writer.Write(dataOffset)
                dataOffset += CUInt(values(i).Length)
            Next
            writer.Write(keys)
            For Each value As Byte() In values
                writer.Write(value)
            Next
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A packed archive holding a parameter file and an icon; the other six entries are empty.
    ''' </summary>
    Public Function Pbp(ByVal paramSfo As Byte(), ByVal icon As Byte()) As Byte()
        Using stream As New MemoryStream(), writer As New BinaryWriter(stream)
            writer.Write(&H50425000UI)
            writer.Write(&H10000UI)
            writer.Write(40)
            For i As Integer = 1 To 7
                writer.Write(40 + paramSfo.Length + If(i = 1, 0, icon.Length))
            Next
            writer.Write(paramSfo)
            writer.Write(icon)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A disc image with PSP_GAME\PARAM.SFO and PSP_GAME\ICON0.PNG, and "PSP GAME" as the system
    ''' identifier at byte 32776, where SupportedFiles looks.
    ''' </summary>
    Public Function Iso(ByVal name As String, ByVal paramSfo As Byte(), ByVal icon As Byte()) As String
        Dim builder As New DiscUtils.Iso9660.CDBuilder()
        builder.AddFile("PSP_GAME\PARAM.SFO", paramSfo)
        builder.AddFile("PSP_GAME\ICON0.PNG", icon)
        Dim filePath As String = Path.Combine(Folder, name)
        builder.Build(filePath)
        Using stream As New FileStream(filePath, FileMode.Open)
            stream.Position = 32776
            stream.Write(Encoding.ASCII.GetBytes("PSP GAME"), 0, 8)
        End Using
        Return filePath
    End Function
End Module
