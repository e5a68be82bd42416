''' <summary>
''' The rules that the jobs rest on: file signatures, parameter files, packed archives and the
''' making of the PBOOT file.
''' </summary>
<Collection("MainForm")>
Public Class RuleTests
    ''' <summary>
    ''' This is the same shared form that JobTests uses.
    ''' </summary>
    Private ReadOnly Form As MainForm

    Public Sub New(ByVal fixture As FormFixture)
        Form = fixture.Form
    End Sub

    <Fact>
    Public Sub SupportedFilesMatchesSignaturesNotExtensions()
        ' This SFO carries a .pbp name and is still refused.
        Assert.False(SupportedFiles.IsSupportedFile(Save("fake.pbp", Sfo("Fake", "FAKE00001"))))
        ' fileType is shared state set by the last IsSupportedFile call, so it is checked right
        ' after each call.
        Assert.Equal(SupportedFiles.FileTypes.UnSupported, SupportedFiles.fileType)

        Dim kinds = {("PSP GAME", SupportedFiles.FileTypes.PSPGAME), ("UMD VIDEO", SupportedFiles.FileTypes.UMDVIDEO), ("UMD MUSIC", SupportedFiles.FileTypes.UMDMUSIC)}
        For Each kind In kinds
            ' The buffer holds 32800 zero bytes, enough for the longest identifier, the 9-byte
            ' "UMD VIDEO", written at 32776.
            Dim disc(32799) As Byte
            Encoding.ASCII.GetBytes(kind.Item1).CopyTo(disc, 32776)
            Assert.True(SupportedFiles.IsSupportedFile(Save(kind.Item2.ToString() & ".iso", disc)))
            Assert.Equal(kind.Item2, SupportedFiles.fileType)
        Next

        ' A missing file throws instead of answering False.
        Assert.Throws(Of FileNotFoundException)(Function() SupportedFiles.IsSupportedFile(Path.Combine(Folder, "missing.iso")))
    End Sub

    <Fact>
    Public Sub SfoRefusesBadSignatureAndAnswersForMissingOrBlankValues()
        Dim notSfo As String = Save("not.sfo", Png(2, 2, Color.Red))
        ' The path and stream overloads of Loadsfo must both throw. Assert.Throws(Of Exception)
        ' demands exactly System.Exception, not a subclass.
        Assert.Throws(Of Exception)(Sub() Call New Global.BubbleCreator.Sfo().Loadsfo(notSfo))
        Assert.Throws(Of Exception)(Sub() Call New Global.BubbleCreator.Sfo().Loadsfo(New MemoryStream(File.ReadAllBytes(notSfo))))

        Dim paramSfo As New Global.BubbleCreator.Sfo
        paramSfo.Loadsfo(New MemoryStream(Sfo("   ", "BLNK00001")))
        ' Asking for a key the file lacks gives back an entry whose data is Nothing; it does not
        ' throw.
        Assert.Null(paramSfo.GetParam("APP_VER").data)
        Assert.False(paramSfo.ContainsParam("APP_VER"))
        Assert.False(paramSfo.ContainsParam("title"))
        Assert.True(paramSfo.ContainsParam("DISC_ID"))
    End Sub

    <Fact>
    Public Sub PbpRefusesBadSignatureAndSizesEntriesFromOffsets()
        Using notPbp As New Global.BubbleCreator.Pbp
            ' LoadPbp throws on an SFO's signature, while ReadFileFromPBP (on the next line)
            ' answers Nothing for the same bytes.
            Assert.Throws(Of Exception)(Sub() notPbp.LoadPbp(New MemoryStream(Sfo("Not", "NOTP00001")), 0))
        End Using
        Assert.Null(Form.ReadFileFromPBP(Save("not.pbp", Sfo("Not", "NOTP00001")), Global.BubbleCreator.Pbp.DataType.ParamSfo))

        Dim paramSfo As Byte() = Sfo("Sized", "SIZE00001")
        Dim icon As Byte() = Png(144, 80, Color.Red)
        ' The header is 40 bytes, and the SFO starts at 40. The icon starts at 40 + the SFO's
        ' length, and the six later offsets all point at the end of the icon.
        Dim archiveBytes As Byte() = Pbp(paramSfo, icon)
        Using archive As New Global.BubbleCreator.Pbp
            archive.LoadPbp(New MemoryStream(archiveBytes), 0)
            ' Sizes come from the gaps between offsets. For example, the SFO's size is (40 + its
            ' length) - 40 = its length. The entries sharing the end offset come out as 0.
            Assert.Equal(CLng(paramSfo.Length), archive.FileSize(Global.BubbleCreator.Pbp.DataType.ParamSfo))
            Assert.Equal(40 + paramSfo.Length, archive.FileOffset(Global.BubbleCreator.Pbp.DataType.Icon0Png))
            Assert.Equal(CLng(icon.Length), archive.FileSize(Global.BubbleCreator.Pbp.DataType.Icon0Png))
            Assert.Equal(0L, archive.FileSize(Global.BubbleCreator.Pbp.DataType.Pic0Png))
            Assert.Equal(0L, archive.FileSize(Global.BubbleCreator.Pbp.DataType.PsarData))
        End Using

        ' An archive that starts at Pos inside a larger stream has its table read from there.
        Dim placed As New MemoryStream()
        ' These are 16 bytes of padding ahead of the archive.
        placed.Write(New Byte(15) {}, 0, 16)
        placed.Write(archiveBytes, 0, archiveBytes.Length)
        Using archive As New Global.BubbleCreator.Pbp
            archive.LoadPbp(placed, 16)
            ' The offset stays relative to the archive's own start, 40 + the SFO's length, not to
            ' the stream's start, which would be 16 more.
            Assert.Equal(40 + paramSfo.Length, archive.FileOffset(Global.BubbleCreator.Pbp.DataType.Icon0Png))
            Assert.Equal(CLng(icon.Length), archive.FileSize(Global.BubbleCreator.Pbp.DataType.Icon0Png))
        End Using
    End Sub

    <Fact>
    Public Sub IconAtTargetSizeKeepsItsOriginalBytes()
        ' With mini off the target is 144 by 80, the size of the PNG given.
        Form.CheckBoxMiniIcon.Checked = False
        Dim original As Byte() = Png(144, 80, Color.Red)
        Form.ProcessFile(Save("exact.png", original), 2)
        Form.TextBoxTitle.Text = "Exact"
        Form.TextBoxTitleId.Text = "EXCT00001"
        Dim pboot As String = Path.Combine(Folder, "EXACT.PBP")
        Form.CreatePBOOT(pboot)
        Assert.Equal(original, Form.ReadFileFromPBP(pboot, Global.BubbleCreator.Pbp.DataType.Icon0Png))

        ' Other formats at the target size are still written as PNG.
        Form.ProcessFile(Save("exact.jpg", Png(144, 80, Color.Red, Imaging.ImageFormat.Jpeg)), 2)
        ' The same PBOOT path is written again.
        Form.CreatePBOOT(pboot)
        Using icon As Image = Image.FromStream(New MemoryStream(Form.ReadFileFromPBP(pboot, Global.BubbleCreator.Pbp.DataType.Icon0Png)))
            Assert.Equal(Imaging.ImageFormat.Png, icon.RawFormat)
        End Using
    End Sub
End Class
