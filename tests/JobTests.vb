''' <summary>
''' One test a job, each through MainForm as the program joins it.
''' </summary>
<Collection("MainForm")>
Public Class JobTests
    ''' <summary>
    ''' The one MainForm from the collection fixture. Tests run one at a time, and each test sees
    ''' whatever the test before it left in the fields, so each test first sets every field that it
    ''' later asserts on.
    ''' </summary>
    Private ReadOnly Form As MainForm

    Public Sub New(ByVal fixture As FormFixture)
        Form = fixture.Form
    End Sub

    ''' <summary>
    ''' Every test icon is one solid fill, so pixel (1, 1) stands for all of it. The colours are
    ''' compared as ToArgb values because Color equality also compares names, and a read pixel never
    ''' equals Color.Red by name.
    ''' </summary>
    Private Shared Function IconColor(ByVal image As Image) As Integer
        Return CType(image, Bitmap).GetPixel(1, 1).ToArgb()
    End Function

    Private Sub LoadIcon(ByVal fill As Color)
        ' Field index 2 is the icon field. The file is named after the fill, as in "Blue.png", so
        ' the icon path differs from colour to colour.
        Form.ProcessFile(Save(fill.Name & ".png", Png(144, 80, fill)), 2)
    End Sub

    Private Sub AssertFields(ByVal title As String, ByVal titleId As String, ByVal iconPath As String, ByVal fill As Color)
        ' The title must appear twice: in the text box and as the preview's caption.
        Assert.Equal(title, Form.TextBoxTitle.Text)
        Assert.Equal(title, Form.LedBulbIcon.TextString)
        Assert.Equal(titleId, Form.TextBoxTitleId.Text)
        Assert.Equal(iconPath, Form.TextBoxIcon.Text)
        Assert.Equal(fill.ToArgb(), IconColor(Form.LedBulbIcon.Image))
    End Sub

    <Fact>
    Public Sub StartWritesReadmeAndRegistersDiscUtils()
        ' FormFixture deleted the readme before showing the form, so finding it here with the
        ' resource's text shows that the form wrote it.
        Assert.Equal(Global.BubbleCreator.My.Resources.readme, File.ReadAllText(Readme))
        Dim isoReader = GetType(MainForm).Assembly.GetReferencedAssemblies().Single(Function(a) a.Name = "DiscUtils.Iso9660")
        ' The DiscUtils.Iso9660 reference must be retrievable from EmbeddedAssembly under its full
        ' assembly name.
        Assert.NotNull(EmbeddedAssembly.Get(isoReader.FullName))
    End Sub

    <Fact>
    Public Sub TitleFieldFedIsoFillsAllThree()
        ' The SFO's title "Iso_Game" is expected back as "Iso Game", so underscores in the title
        ' become spaces. The icon box then holds the ISO's own path.
        Dim isoPath As String = Iso("game.iso", Sfo("Iso_Game", "ISOG00001"), Png(144, 80, Color.Red))
        Form.ProcessFile(isoPath, 0)
        AssertFields("Iso Game", "ISOG00001", isoPath, Color.Red)
    End Sub

    <Fact>
    Public Sub TitleFieldFedPbpFillsAllThree()
        Dim pbpPath As String = Save("game.pbp", Pbp(Sfo("Pbp Game", "PBPG00001"), Png(144, 80, Color.Lime)))
        Form.ProcessFile(pbpPath, 0)
        AssertFields("Pbp Game", "PBPG00001", pbpPath, Color.Lime)
    End Sub

    <Fact>
    Public Sub TitleFieldFedSfoLeavesIcon()
        ' A bare SFO carries no icon, so the blue icon and its path, loaded just before, must come
        ' through unchanged.
        LoadIcon(Color.Blue)
        Dim iconPath As String = Form.TextBoxIcon.Text
        Form.ProcessFile(Save("param.sfo", Sfo("Sfo Game", "SFOG00001")), 0)
        AssertFields("Sfo Game", "SFOG00001", iconPath, Color.Blue)
    End Sub

    <Fact>
    Public Sub TitleIdFieldChangesOnlyTitleId()
        Form.TextBoxTitle.Text = "Kept"
        LoadIcon(Color.Blue)
        Dim iconPath As String = Form.TextBoxIcon.Text
        ' Field 1 takes only the title ID. The PBP's "Not Taken" title and red icon are ignored,
        ' so "Kept" and the blue icon stay.
        Form.ProcessFile(Save("id.pbp", Pbp(Sfo("Not Taken", "IDID00001"), Png(144, 80, Color.Red))), 1)
        AssertFields("Kept", "IDID00001", iconPath, Color.Blue)
    End Sub

    <Fact>
    Public Sub IconFieldTakesImageFileIsoAndPbp()
        Form.TextBoxTitle.Text = "Kept"
        Form.TextBoxTitleId.Text = "KEPT00001"
        ' The PNG bytes are saved under a .gif name and are still accepted for the icon field.
        Dim imagePath As String = Save("icon.gif", Png(144, 80, Color.Blue))
        Form.ProcessFile(imagePath, 2)
        AssertFields("Kept", "KEPT00001", imagePath, Color.Blue)
        ' Given a disc or an archive, the icon field takes only its icon, and the hand-set title
        ' and title ID survive.
        Dim isoPath As String = Iso("icon.iso", Sfo("Not Taken", "NOTT00001"), Png(144, 80, Color.Red))
        Form.ProcessFile(isoPath, 2)
        AssertFields("Kept", "KEPT00001", isoPath, Color.Red)
        Dim pbpPath As String = Save("icon.pbp", Pbp(Sfo("Not Taken", "NOTT00001"), Png(144, 80, Color.Lime)))
        Form.ProcessFile(pbpPath, 2)
        AssertFields("Kept", "KEPT00001", pbpPath, Color.Lime)
    End Sub

    ''' <summary>
    ''' Raises DragEnter and DragDrop on the box as a drop from the desktop does.
    ''' </summary>
    Private Shared Sub Drop(ByVal box As TextBox, ByVal filePath As String)
        ' A file drop from the desktop carries its paths as a one-item FileDrop string array.
        Drop(box, New DataObject(DataFormats.FileDrop, New String() {filePath}))
    End Sub

    Private Shared Sub Drop(ByVal box As TextBox, ByVal data As DataObject)
        ' There is no key state and the position is 0,0. Copy is allowed, and Effect starts at
        ' None, so a Copy at the end can only have been set by a handler.
        Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        For Each handler As String In {"OnDragEnter", "OnDragDrop"}
            ' OnDragEnter and OnDragDrop are protected on Control, so reflection calls them in
            ' that order with one shared args object. The Effect set during DragEnter is therefore
            ' still visible when DragDrop runs.
            GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
        Next
        ' This holds for every drop in this file, including those that later change nothing.
        Assert.Equal(DragDropEffects.Copy, e.Effect)
    End Sub

    <Fact>
    Public Sub DropsOnTheThreeBoxes()
        ' The title box takes both the title and the title ID ("DROP00001") from the SFO. The next
        ' drop replaces the ID with DROP00002.
        Drop(Form.TextBoxTitle, Save("drop.sfo", Sfo("Dropped", "DROP00001")))
        Drop(Form.TextBoxTitleId, Save("drop.pbp", Pbp(Sfo("Not Taken", "DROP00002"), Png(144, 80, Color.Red))))
        Dim imagePath As String = Save("drop.png", Png(144, 80, Color.Blue))
        Drop(Form.TextBoxIcon, imagePath)
        AssertFields("Dropped", "DROP00002", imagePath, Color.Blue)

        ' These bytes are accepted elsewhere in these tests. Only the .txt and .tif names set
        ' these drops apart, and all three must leave the fields as they were.
        Dim otherPath As String = Save("drop.txt", Sfo("Not Taken", "NOTT00001"))
        Dim otherImage As String = Save("drop.tif", Png(144, 80, Color.Red))
        Drop(Form.TextBoxTitle, otherPath)
        Drop(Form.TextBoxTitleId, otherPath)
        Drop(Form.TextBoxIcon, otherImage)
        AssertFields("Dropped", "DROP00002", imagePath, Color.Blue)

        ' Plain text is let in by DragEnter, but only files are taken.
        For Each box As TextBox In {Form.TextBoxTitle, Form.TextBoxTitleId, Form.TextBoxIcon}
            Drop(box, New DataObject(DataFormats.StringFormat, "plain text"))
        Next
        AssertFields("Dropped", "DROP00002", imagePath, Color.Blue)
    End Sub

    Private Function PaintPreview() As Bitmap
        ' The coordinates below assume a 130 by 130 preview.
        Dim painted As New Bitmap(130, 130)
        Form.LedBulbIcon.DrawToBitmap(painted, New Rectangle(0, 0, 130, 130))
        Return painted
    End Function

    ''' <summary>
    ''' This is the text band of a 130 by 130 preview. The icon's bottom is 65 and the band starts
    ''' at 65 + 4 = 69, it is 130 \ 4 = 32 high (to 100), and it is 130 - 24 = 106 wide (12 to 117).
    ''' Pixels below half brightness here come from the caption.
    ''' </summary>
    Private Shared Function DarkPixels(ByVal painted As Bitmap) As Integer
        Dim count As Integer = 0
        For y As Integer = 69 To 100
            For x As Integer = 12 To 117
                If painted.GetPixel(x, y).GetBrightness() < 0.5 Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub PreviewPaintsTitleIconAndMiniIcon()
        Form.CheckBoxMiniIcon.Checked = False
        Form.TextBoxTitle.Text = ""
        LoadIcon(Color.Red)
        Dim wide As Bitmap = PaintPreview()
        ' The wide icon, 72 by 40, spans x 29 to 100 and y 25 to 64, so both pixels fall inside
        ' it.
        Assert.Equal(Color.Red.ToArgb(), wide.GetPixel(33, 45).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), wide.GetPixel(65, 45).ToArgb())
        ' An empty title draws no caption, so the band stays free of dark pixels.
        Assert.Equal(0, DarkPixels(wide))

        Form.TextBoxTitle.Text = "Preview"
        Form.CheckBoxMiniIcon.Checked = True
        Dim mini As Bitmap = PaintPreview()
        ' The mini icon, 40 by 40, spans x 45 to 84. Point (33, 45) therefore shows the bubble's
        ' AliceBlue fill, while (65, 45) is still icon.
        Assert.Equal(Color.AliceBlue.ToArgb(), mini.GetPixel(33, 45).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), mini.GetPixel(65, 45).ToArgb())
        Assert.True(DarkPixels(mini) > 0)
    End Sub

    Private Function ReadBack(ByVal pboot As String, ByVal title As String, ByVal titleId As String, ByVal iconSize As Size) As Byte()
        Dim paramSfo As New Global.BubbleCreator.Sfo
        paramSfo.Loadsfo(New MemoryStream(Form.ReadFileFromPBP(pboot, Global.BubbleCreator.Pbp.DataType.ParamSfo)))
        ' TITLE is compared with its trailing NULs trimmed, since the stored value can carry
        ' padding after the text. DISC_ID must match exactly.
        Assert.Equal(title, paramSfo.GetParam("TITLE").data.TrimEnd(ChrW(0)))
        Assert.Equal(titleId, paramSfo.GetParam("DISC_ID").data)
        Dim icon As Byte() = Form.ReadFileFromPBP(pboot, Global.BubbleCreator.Pbp.DataType.Icon0Png)
        ' Whatever the source image, the written icon must decode as a PNG of exactly iconSize.
        Using image As Image = Image.FromStream(New MemoryStream(icon))
            Assert.Equal(iconSize, image.Size)
            Assert.Equal(Imaging.ImageFormat.Png, image.RawFormat)
        End Using
        Return icon
    End Function

    <Fact>
    Public Sub CreatePbootWritesTitleIdAndIcon()
        Form.CheckBoxMiniIcon.Checked = False
        ' The source icon is 100 by 50, yet with mini off the icon read back must be 144 by 80.
        Form.ProcessFile(Save("small.png", Png(100, 50, Color.Blue)), 2)
        Form.TextBoxTitle.Text = "First Title"
        ' The lower-case ID is expected back as "ABCD12345".
        Form.TextBoxTitleId.Text = "abcd12345"
        Dim first As String = Path.Combine(Folder, "FIRST.PBP")
        Form.CreatePBOOT(first)
        ReadBack(first, "First Title", "ABCD12345", New Size(144, 80))

        ' The second file starts from the template again, so it carries the new title alone.
        Form.CheckBoxMiniIcon.Checked = True
        Form.TextBoxTitle.Text = "Second"
        Dim second As String = Path.Combine(Folder, "SECOND.PBP")
        Form.CreatePBOOT(second)
        ReadBack(second, "Second", "ABCD12345", New Size(80, 80))

        ' A title over 128 UTF-8 bytes is cut to the characters that fit, and the values after
        ' it stay where the SFO's offsets point.
        Form.TextBoxTitle.Text = New String("é"c, 100)
        Dim third As String = Path.Combine(Folder, "THIRD.PBP")
        Form.CreatePBOOT(third)
        Dim paramSfo As New Global.BubbleCreator.Sfo
        paramSfo.Loadsfo(New MemoryStream(Form.ReadFileFromPBP(third, Global.BubbleCreator.Pbp.DataType.ParamSfo)))
        ' The values stored after TITLE must still read correctly.
        Assert.Equal("6.60", paramSfo.GetParam("PSP_SYSTEM_VER").data)
        Assert.Equal("0", paramSfo.GetParam("USE_USB").data)
    End Sub

    <Fact>
    Public Sub AboutOpensWithTheBackgroundAndOkCloses()
        Dim about As About = Global.BubbleCreator.My.MyProject.Forms.About
        Dim background As Image = Nothing
        ' The handler records the About form's background and presses OK as soon as the form is
        ' shown, so no user is needed.
        AddHandler about.Shown, Sub()
                                    background = about.BackgroundImage
                                    about.ButtonOK.PerformClick()
                                End Sub
        Form.ButtonAbout.PerformClick()
        ' Same, not Equal: the About form shows the main form's very Image object.
        Assert.Same(Form.BackgroundImage, background)
        Assert.False(about.Visible)
    End Sub

    <Fact>
    Public Sub ValidStringRefusesEmptyTitleAndShortTitleId()
        ' Nothing and "" fail even at length 1. "ABCD1234" has 8 characters and fails at 9, while
        ' the 9-character ID passes.
        Assert.False(Form.ValidString(Nothing, 1))
        Assert.False(Form.ValidString("", 1))
        Assert.False(Form.ValidString("ABCD1234", 9))
        Assert.True(Form.ValidString("ABCD12345", 9))
    End Sub
End Class
