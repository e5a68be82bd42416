' Builds a PBOOT.PBP file from a title, a title ID and an icon that the user types in or takes
' from ISO, PBP, SFO or image files. Picking or dropping a file goes through ProcessFile, which
' reads PARAM.SFO and ICON0.PNG from an ISO through DiscUtils or from a PBP through the Pbp class,
' then fills the text boxes. Their TextChanged handlers copy the text into the Input fields, and
' IconData keeps the raw icon bytes. On Create, the inputs are checked, PrepareSFO writes the
' title and ID into the embedded SFO template, and CreatePBOOT writes the header, the SFO, the
' resized icon and two fixed blocks, then patches the section offsets into the header. The
' DiscUtils assembly is loaded from an embedded resource and handed to the runtime through
' AssemblyResolve, which the Load handler registers.
#Region "Imports"
Imports System
Imports System.IO
#End Region

Public Class MainForm

#Region "Properties, Functions"
    ''' <summary>
    ''' Runs whenever the runtime cannot find an assembly by itself, and answers with the copy that
    ''' EmbeddedAssembly holds under that full name, so DiscUtils can be used without a DLL beside
    ''' the executable.
    ''' </summary>
    Private Shared Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As Reflection.Assembly
        Return EmbeddedAssembly.Get(args.Name)
    End Function
#End Region

#Region "MainForm"
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The resource name is prefixed with the assembly name because embedded resources are
        ' named after the project's root namespace.
        Dim strEmbeddedAssembly As String = My.Application.Info.AssemblyName & ".DiscUtils.Iso9660.dll"
        EmbeddedAssembly.Load(strEmbeddedAssembly, "System.Windows.Forms.DiscUtils.Iso9660.dll")

        ' The handler has to be registered before any method using DiscUtils types first runs,
        ' because the runtime looks for that assembly only then.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve

        SetCueText(TextBoxTitle, "Type or Drag'n'Drop (.iso, .pbp, .sfo)")
        SetCueText(TextBoxTitleId, "Type or Drag'n'Drop (.iso, .pbp, .sfo)")
        SetCueText(TextBoxIcon, "Drag'n'Drop (.iso, .pbp, image files)")

        ' About is the default instance of the About form, so it shares this form's background
        ' image before it is ever shown.
        About.BackgroundImage = Me.BackgroundImage
        ' Makes the whole form repaint on every resize instead of only the newly exposed strip, so
        ' the background image is drawn again at the new size.
        Me.ResizeRedraw = True

        Try

            ' Writes the bundled readme next to the executable each time the form loads, replacing
            ' any existing copy; if the folder cannot be written to, the error is ignored and the
            ' form still opens.
            Dim DestinationPath As String = Path.GetDirectoryName(Application.ExecutablePath) & _
                    Path.DirectorySeparatorChar & "readme.txt"
            File.WriteAllText(DestinationPath, My.Resources.readme, System.Text.Encoding.UTF8)

        Catch
        End Try

    End Sub

#End Region

#Region "Inputs"
    ''' <summary>
    ''' These three fields mirror the text boxes through their TextChanged handlers, and
    ''' ButtonCreate_Click, PrepareSFO and CreatePBOOT read only these fields, never the boxes
    ''' directly.
    ''' </summary>
    Private InputTitle As String
    Private InputTitleId As String
    Private InputImage As String

    ''' <summary>
    ''' Extensions are kept lowercase with the leading dot, because the drop handlers compare them
    ''' against the lowercased file name with EndsWith.
    ''' </summary>
    Private SupportedTitles As String() = New String() {".iso", ".pbp", ".sfo"}
    ''' <summary>
    ''' .iso and .pbp are included because ProcessFile can pull ICON0.PNG out of those containers as
    ''' well as load a plain image.
    ''' </summary>
    Private SupportedImages As String() = New String() {".png", ".jpg", ".jpeg", ".bmp", ".gif", ".iso", ".pbp"}

#End Region

#Region "Browse File"
    Private Sub ButtonTitle_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonTitle.Click

        OpenFile("Supported files (*.iso;*.pbp;*.sfo)|*.iso;*.pbp;*.sfo", 0)

    End Sub

    Private Sub ButtonTitleId_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonTitleId.Click

        OpenFile("Supported files (*.iso;*.pbp;*.sfo)|*.iso;*.pbp;*.sfo", 1)

    End Sub

    Private Sub ButtonIcon_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonIcon.Click

        OpenFile("Supported files (*.iso;*.pbp;*.png;*.jpg;*.jpeg;*.bmp;*.gif)|*.iso;*.pbp;*.png;*.jpg;*.jpeg;*.bmp;*.gif", 2)

    End Sub

    ''' <summary>
    ''' The index chooses the target box and is passed unchanged to ProcessFile: 0 is the title, 1
    ''' the title ID, 2 the icon. Only a confirmed selection is processed; Cancel leaves every field
    ''' as it was.
    ''' </summary>
    Private Sub OpenFile(ByVal filter As String, ByVal index As Integer)

        Dim dialog As New OpenFileDialog()

        With dialog

            .AutoUpgradeEnabled = True
            .CheckFileExists = True
            .Multiselect = False
            .Filter = filter

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                ProcessFile(.FileName, index)

            End If

        End With

    End Sub

    Private Sub TextBoxTitle_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxTitle.TextChanged

        ' The title also drives the text shown in the LedBulbIcon preview, so typing updates the
        ' preview at once.
        InputTitle = TextBoxTitle.Text
        LedBulbIcon.TextString = InputTitle

    End Sub

    ''' <summary>
    ''' Setting the Text properties here fires the TextChanged handlers, which is how file input
    ''' reaches InputTitle, InputTitleId and InputImage. Index 0 fills title, title ID and icon;
    ''' index 1 fills only the title ID; index 2 fills only the icon. Any exception, such as an
    ''' unreadable ISO or a missing SFO key, is swallowed, and boxes already set before the failure
    ''' keep their new values.
    ''' </summary>
    Public Sub ProcessFile(ByVal inputFile As String, ByVal index As Integer)

        Dim rData As Byte() = Nothing

        Try

            ' Thanks to AndAlso, fileType is read only after File.Exists and IsSupportedFile have
            ' both returned True for this file.
            If File.Exists(inputFile) AndAlso SupportedFiles.IsSupportedFile(inputFile) AndAlso _
                    SupportedFiles.fileType = SupportedFiles.FileTypes.PSPGAME Then
                rData = ReadFileFromISO(inputFile, "PSP_GAME\PARAM.SFO")

                If rData IsNot Nothing Then
                    Dim paramSfo As New Sfo
                    paramSfo.Loadsfo(New MemoryStream(rData))
                    If index = 0 Then
                        ' SFO values store spaces as underscores in this flow, so they are turned
                        ' back into spaces; for example, a stored TITLE of A_B shows as A B.
                        TextBoxTitle.Text = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                        LedBulbIcon.TextString = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                        TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                    ElseIf index = 1 Then
                        TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                    End If
                End If

                ' Index 1 skips the icon, so choosing a file only for its title ID never replaces
                ' the icon already loaded.
                If index = 0 Or index = 2 Then
                    rData = ReadFileFromISO(inputFile, "PSP_GAME\ICON0.PNG")

                    If rData IsNot Nothing Then
                        ' The raw PNG bytes are kept as they are, so that ResizeImageStream can
                        ' hand them back unchanged when no resize is needed.
                        IconData = rData
                        LedBulbIcon.Image = ImageConverter.byteArrayToImage(rData, Imaging.ImageFormat.Png)
                        TextBoxIcon.Text = inputFile
                    End If
                End If

            ElseIf File.Exists(inputFile) AndAlso SupportedFiles.IsSupportedFile(inputFile) AndAlso _
                    SupportedFiles.fileType = SupportedFiles.FileTypes.PBP Then

                rData = ReadFileFromPBP(inputFile, Pbp.DataType.ParamSfo)

                If rData IsNot Nothing Then
                    Dim paramSfo As New Sfo
                    paramSfo.Loadsfo(New MemoryStream(rData))
                    If index = 0 Then
                        TextBoxTitle.Text = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                        LedBulbIcon.TextString = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                        TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                    ElseIf index = 1 Then
                        TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                    End If
                End If

                If index = 0 Or index = 2 Then
                    rData = ReadFileFromPBP(inputFile, Pbp.DataType.Icon0Png)

                    If rData IsNot Nothing Then
                        IconData = rData
                        LedBulbIcon.Image = ImageConverter.byteArrayToImage(rData, Imaging.ImageFormat.Png)
                        TextBoxIcon.Text = inputFile
                    End If
                End If

            ElseIf File.Exists(inputFile) AndAlso SupportedFiles.IsSupportedFile(inputFile) AndAlso _
                    SupportedFiles.fileType = SupportedFiles.FileTypes.SFO Then

                Dim paramSfo As New Sfo
                ' An SFO file has no icon, so this branch handles only indexes 0 and 1; index 2
                ' never reaches it, because neither the icon dialog filter nor SupportedImages
                ' includes .sfo.
                paramSfo.Loadsfo(inputFile)
                If index = 0 Then
                    TextBoxTitle.Text = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                    LedBulbIcon.TextString = paramSfo.GetParam("TITLE").data.Replace("_", " ")
                    TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                ElseIf index = 1 Then
                    TextBoxTitleId.Text = paramSfo.GetParam("DISC_ID").data.Replace("_", " ")
                End If


            ElseIf File.Exists(inputFile) Then
                TextBoxIcon.Text = inputFile
                IconData = File.ReadAllBytes(inputFile)
                LedBulbIcon.Image = ImageConverter.byteArrayToImage(IconData, Imaging.ImageFormat.Png)
            End If

        Catch
        End Try

    End Sub
	
	 ''' <summary>
	 ''' The ID is stored in upper case, so lowercase typing still gives the upper-case ID that
	 ''' PrepareSFO writes into the SFO.
	 ''' </summary>
	 Private Sub TextBoxTitleId_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxTitleId.TextChanged

        InputTitleId = TextBoxTitleId.Text.ToUpper


    End Sub

    Private Sub TextBoxIcon_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxIcon.TextChanged

        InputImage = TextBoxIcon.Text

    End Sub

    ''' <summary>
    ''' Shared by all three boxes. Text drags are also given the Copy effect, but the DragDrop
    ''' handlers read only FileDrop data, so a text drop loops over an empty array and changes
    ''' nothing.
    ''' </summary>
    Private Sub TextBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles TextBoxTitle.DragEnter, _
            TextBoxIcon.DragEnter, TextBoxTitleId.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(DataFormats.StringFormat) Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    Private Sub TextBoxTitle_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles TextBoxTitle.DragDrop

        ' If GetData returns Nothing, the If operator swaps in an empty array so the loop just
        ' does nothing. When several files are dropped, each matching one is processed in turn and
        ' the last one wins.
        For Each File As String In If(e.Data.GetData(DataFormats.FileDrop), New String() {})
            If System.IO.File.Exists(File) Then
                For Each title_Extension As String In SupportedTitles
                    If File.ToLower.EndsWith(title_Extension) Then
                        ProcessFile(File, 0)
                        ' Stops the extension scan after the first match, so a file is never
                        ' processed twice.
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub TextBoxTitleId_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles TextBoxTitleId.DragDrop

        For Each File As String In If(e.Data.GetData(DataFormats.FileDrop), New String() {})
            If System.IO.File.Exists(File) Then
                For Each title_Extension As String In SupportedTitles
                    If File.ToLower.EndsWith(title_Extension) Then
                        ProcessFile(File, 1)
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub TextBoxIcon_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles TextBoxIcon.DragDrop

        ' Same pattern as the title drop, but checked against SupportedImages and sent to
        ' ProcessFile with index 2, so only the icon is changed.
        For Each File As String In If(e.Data.GetData(DataFormats.FileDrop), New String() {})

            If System.IO.File.Exists(File) Then

                For Each image_Extension As String In SupportedImages

                    If File.ToLower.EndsWith(image_Extension) Then
                        ProcessFile(File, 2)
                        Exit For
                    End If

                Next

            End If

        Next

    End Sub

#End Region

#Region "Mini Icon"

    ''' <summary>
    ''' Holds the bytes of the last icon loaded, or Nothing when none has been loaded; CreatePBOOT
    ''' writes an icon only when this is set.
    ''' </summary>
    Private IconData As Byte() = Nothing

    ''' <summary>
    ''' Returns IconData unchanged when the image is a PNG that already has the target size, so the
    ''' original bytes are kept rather than re-encoded. Otherwise the resized image is saved as PNG.
    ''' Any failure returns Nothing.
    ''' </summary>
    Public Function ResizeImageStream(ByVal original As Image, ByVal imagesize As Size) As Byte()

        Try
            ' The early return hands back IconData rather than bytes of the original parameter, so
            ' callers must pass the image decoded from IconData, as CreatePBOOT does.
            If original.Width = imagesize.Width And original.Height = imagesize.Height And original.RawFormat.Equals(Imaging.ImageFormat.Png) Then
                Return IconData
            Else
                Dim newimage As Image = ResizeImage(original, imagesize, False)
                Dim outputstream As New MemoryStream()
                newimage.Save(outputstream, Imaging.ImageFormat.Png)
                Return outputstream.ToArray
            End If
        Catch
        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Matching ignores case on both sides; for example, GAME.PBP matches .pbp. An empty extension
    ''' list returns False.
    ''' </summary>
    Public Function isSupported(ByVal input As String, ByVal ext() As String) As Boolean

        For Each extension As String In ext
            If input.ToLower.EndsWith(extension.ToLower) Then
                Return True
            End If
        Next
        Return False

    End Function
#End Region

#Region "Read file from Iso"
    ''' <summary>
    ''' Returns Nothing when filepath does not exist inside the image. Errors from opening or
    ''' parsing the ISO are not caught here; they reach the caller, and ProcessFile swallows them.
    ''' </summary>
    Public Function ReadFileFromISO(ByVal InputFile As String, ByVal filepath As String) As Byte()

        Dim _readdata As Byte() = Nothing

        Using iso As New FileStream(InputFile, _
                     FileMode.Open, FileAccess.Read, FileShare.Read)

            Using cd As New DiscUtils.Iso9660.CDReader(iso, True)

                If cd.Exists(filepath) Then

                    Using entryStream As System.IO.Stream = cd.OpenFile(filepath, System.IO.FileMode.Open)

                        ' ReDim takes the upper bound, hence Length - 1; a zero-length entry gives
                        ' ReDim(-1), which makes an empty array. CInt throws OverflowException for
                        ' entries larger than Integer.MaxValue.
                        ReDim _readdata(CInt(entryStream.Length - 1))
                        entryStream.Read(_readdata, 0, _readdata.Length)

                    End Using
                End If

            End Using

        End Using

        Return _readdata

    End Function
#End Region

#Region "Read file from Pbp"
    ''' <summary>
    ''' Unlike ReadFileFromISO, every failure here, including a bad file or a missing section, is
    ''' caught and turned into Nothing, which ProcessFile treats as no data.
    ''' </summary>
    Public Function ReadFileFromPBP(ByVal filepath As String, ByVal dataType As Pbp.DataType) As Byte()

        Try
            Dim _readdata As Byte() = Nothing

            Using pbpFile As New Pbp
                pbpFile.LoadPbp(filepath)
                ' The section's offset and size both come from the loaded Pbp, so LoadPbp must run
                ' before either of them is asked for.
                pbpFile.SeekPbp(pbpFile.FileOffset(dataType), SeekOrigin.Begin)
                ReDim _readdata(CInt(pbpFile.FileSize(dataType) - 1))
                pbpFile.ReadBytes(_readdata)
            End Using

            Return _readdata
        Catch
        End Try

        Return Nothing

    End Function
#End Region

#Region "Checkbox Mini Icon"
    Private Sub CheckBoxMiniIcon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxMiniIcon.CheckedChanged
        ' Changes only the preview. CreatePBOOT reads the same check box to pick 80 by 80 or 144
        ' by 80 for the icon it writes.
        LedBulbIcon.ImageIsMini = CheckBoxMiniIcon.Checked
    End Sub
#End Region

#Region "Check Input"
    ''' <summary>
    ''' In Visual Basic, Nothing = "" is True, so an input that was never set also fails.
    ''' minimum_length counts characters, not bytes.
    ''' </summary>
    Public Function ValidString(ByVal str As String, Optional ByVal minimum_length As Integer = 0) As Boolean
        ' Checked first, so the Length test below never runs on Nothing.
        If str = "" Then
            Return False
        End If
        If str.Length < minimum_length Then Return False
        Return True
    End Function
#End Region

#Region "Creating SFO"
    ' Input SFO
    Private SfoData As Byte() = {&H0, &H50, &H53, &H46, &H1, &H1, &H0, &H0, &HD4, &H0, &H0, &H0, &H4C, &H1, &H0, &H0, _
   &HC, &H0, &H0, &H0, &H0, &H0, &H4, &H2, &H6, &H0, &H0, &H0, &H8, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H8, &H0, &H4, &H4, &H4, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &H8, &H0, &H0, &H0, &H12, &H0, &H4, &H4, &H4, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &HC, &H0, &H0, &H0, &H1B, &H0, &H4, &H2, &H3, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &H10, &H0, &H0, &H0, &H24, &H0, &H4, &H2, &HA, &H0, &H0, &H0, &H10, &H0, &H0, &H0, _
   &H14, &H0, &H0, &H0, &H2C, &H0, &H4, &H2, &H5, &H0, &H0, &H0, &H8, &H0, &H0, &H0, _
   &H24, &H0, &H0, &H0, &H39, &H0, &H4, &H4, &H4, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &H2C, &H0, &H0, &H0, &H48, &H0, &H4, &H2, &H35, &H0, &H0, &H0, &H80, &H0, &H0, &H0, _
   &H30, &H0, &H0, &H0, &H54, &H0, &H4, &H2, &H5, &H0, &H0, &H0, &H8, &H0, &H0, &H0, _
   &HB0, &H0, &H0, &H0, &H63, &H0, &H4, &H4, &H4, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &HB8, &H0, &H0, &H0, &H6A, &H0, &H4, &H2, &H2C, &H0, &H0, &H0, &H80, &H0, &H0, &H0, _
   &HBC, &H0, &H0, &H0, &H70, &H0, &H4, &H4, &H4, &H0, &H0, &H0, &H4, &H0, &H0, &H0, _
   &H3C, &H1, &H0, &H0, &H41, &H50, &H50, &H5F, &H56, &H45, &H52, &H0, &H41, &H54, &H54, &H52, _
   &H49, &H42, &H55, &H54, &H45, &H0, &H42, &H4F, &H4F, &H54, &H41, &H42, &H4C, &H45, &H0, &H43, _
   &H41, &H54, &H45, &H47, &H4F, &H52, &H59, &H0, &H44, &H49, &H53, &H43, &H5F, &H49, &H44, &H0, _
   &H44, &H49, &H53, &H43, &H5F, &H56, &H45, &H52, &H53, &H49, &H4F, &H4E, &H0, &H50, &H41, &H52, _
   &H45, &H4E, &H54, &H41, &H4C, &H5F, &H4C, &H45, &H56, &H45, &H4C, &H0, &H50, &H42, &H4F, &H4F, _
   &H54, &H5F, &H54, &H49, &H54, &H4C, &H45, &H0, &H50, &H53, &H50, &H5F, &H53, &H59, &H53, &H54, _
   &H45, &H4D, &H5F, &H56, &H45, &H52, &H0, &H52, &H45, &H47, &H49, &H4F, &H4E, &H0, &H54, &H49, _
   &H54, &H4C, &H45, &H0, &H55, &H53, &H45, &H5F, &H55, &H53, &H42, &H0, &H30, &H32, &H2E, &H30, _
   &H30, &H0, &H0, &H0, &H1, &H0, &H0, &H0, &H2, &H0, &H0, &H0, &H50, &H47, &H0, &H0, _
   &H58, &H58, &H58, &H58, &H30, &H30, &H30, &H30, &H30, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H31, &H2E, &H30, &H32, &H0, &H0, &H0, &H0, &H1, &H0, &H0, &H0, &H42, &H75, &H62, &H62, _
   &H6C, &H65, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H36, &H2E, &H36, &H30, _
   &H0, &H0, &H0, &H0, &H0, &H80, &H0, &H0, &H42, &H75, &H62, &H62, &H6C, &H65, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' The first call to PrepareSFO stores here a reference to the embedded SfoData array.
    ''' PrepareSFO then assigns a new array to SfoData, so the template keeps its placeholders, and
    ''' each later Create starts again from it rather than from the last output.
    ''' </summary>
    Private SfoTemplate As Byte() = Nothing

    ' Input PBOOT.PBP
    Private PbpData As Byte() = {&H0, &H50, &H42, &H50, &H0, &H0, &H1, &H0, &H28, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
      &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
      &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' Written after the icon. Its start offset fills header slots 16 through 32, and its length of
    ''' 48 bytes puts psarData 48 bytes further on.
    ''' </summary>
    Private pspData As Byte() = {&H7E, &H50, &H53, &H50, &H0, &H0, &H2, &H0, &H1, &H1, &H44, &H75, &H6D, &H6D, &H79, &H21, _
      &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
      &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ' Input DATA.PSAR
    Private psarData As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' Works on an uppercase hex text of the whole SFO and replaces the placeholder byte runs with
    ''' the hex of the inputs. The title ID placeholder is 18 hex digits, which is nine bytes,
    ''' matching the nine characters ButtonCreate_Click requires. Encoding.ASCII turns any non-ASCII
    ''' character into a question mark.
    ''' </summary>
    Public Sub PrepareSFO()

        ' Replace TitleID
        If SfoTemplate Is Nothing Then SfoTemplate = SfoData
        Dim _sfo As String = BytesHexConverter.BytesToHexString(SfoTemplate)
        Dim _replacetitleid_bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(InputTitleId)
        Dim _replacetitleid_hexstring As String = BytesHexConverter.BytesToHexString(_replacetitleid_bytes)
        _sfo = _sfo.Replace("585858583030303030", _replacetitleid_hexstring)

        ' Replace Title (max. 128 bytes)
        ' A title over 128 bytes is cut to the whole characters that fit, so that the
        ' replacement is never longer than the placeholder.
        Dim _title As String = InputTitle
        ' Removes one UTF-16 character per pass until the UTF-8 size fits; for example, a
        ' 130-character ASCII title loses its last two characters.
        While System.Text.Encoding.UTF8.GetByteCount(_title) > 128
            _title = _title.Remove(_title.Length - 1)
        End While
        Dim _replacetitle_bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(_title)
        Dim _replacetitle_hexstring As String = BytesHexConverter.BytesToHexString(_replacetitle_bytes)

        ' Pads with zeros to 256 hex digits, which is 128 bytes. For example, a 5-byte title gives
        ' 10 digits and gets 246 zeros added.
        While _replacetitle_hexstring.Length < 256
            _replacetitle_hexstring += "0"
        End While

        _sfo = _sfo.Replace("427562626C650000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000", _replacetitle_hexstring)
        ' The result replaces SfoData, which CreatePBOOT writes immediately after the 40-byte
        ' header.
        SfoData = BytesHexConverter.HexStringToBytes(_sfo)
    End Sub

    ''' <summary>
    ''' Builds the file in one pass, then seeks back to patch the section offsets. Any failure
    ''' deletes the partial file and shows the error, so no half-written output is left.
    ''' </summary>
    Public Sub CreatePBOOT(ByVal outputfile As String)
        Try

            ' Deleting first means the file is always created new, even though the save dialog has
            ' already asked before overwriting.
            If File.Exists(outputfile) Then File.Delete(outputfile)
            ' Index 0 holds the icon offset, 1 the pspData offset, 2 the psarData offset. Index 0
            ' stays 0 when no icon is written.
            Dim _fileoffsets(2) As Integer

            ' Must run before the writes below, because it rebuilds SfoData from the current
            ' inputs.
            PrepareSFO()

            Dim ResizedIcon As Byte() = Nothing

            ' The icon is re-encoded to 80 by 80 for the mini style and 144 by 80 otherwise. If no
            ' icon was loaded or resizing fails, ResizedIcon stays Nothing and no icon is
            ' written.
            If Not IconData Is Nothing Then
                If CheckBoxMiniIcon.Checked Then
                    ResizedIcon = ResizeImageStream(ImageConverter.byteArrayToImage(IconData, Imaging.ImageFormat.Png), New Size(80, 80))
                Else
                    ResizedIcon = ResizeImageStream(ImageConverter.byteArrayToImage(IconData, Imaging.ImageFormat.Png), New Size(144, 80))
                End If
            End If

            Using outstream As New FileStream(outputfile, FileMode.Create, FileAccess.ReadWrite, FileShare.Read, 1024)
                outstream.Write(PbpData, 0, PbpData.Length)
                outstream.Write(SfoData, 0, SfoData.Length)

                If Not ResizedIcon Is Nothing Then
                    _fileoffsets(0) = CInt(outstream.Position)
                    outstream.Write(ResizedIcon, 0, ResizedIcon.Length)
                End If
                ' For example, with a 2,000-byte icon, offset 1 is offset 0 plus 2000, and offset
                ' 2 is 48 bytes after that.
                _fileoffsets(1) = CInt(outstream.Position)
                outstream.Write(pspData, 0, pspData.Length)
                _fileoffsets(2) = CInt(outstream.Position)
                outstream.Write(psarData, 0, psarData.Length)

                ' Header slots are four bytes each, at 12 through 36. Slot 8 is not patched and
                ' keeps the template value, which stays correct because SfoData always starts
                ' right after the 40-byte header.
                outstream.Position = 12
                ' Without an icon, offset 0 is still 0, so this slot gets pspData's start instead,
                ' the same value as slot 16, and no icon bytes lie between them.
                Dim _icon0number_byte() As Byte = System.BitConverter.GetBytes(If(_fileoffsets(0) > 0, _fileoffsets(0), _fileoffsets(1)))
                outstream.Write(_icon0number_byte, 0, _icon0number_byte.Length)

                outstream.Position = 16
                ' Slots 16 through 32 all receive pspData's start, so nothing is written between
                ' the icon's end and pspData.
                Dim _icon1number_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(1))
                outstream.Write(_icon1number_byte, 0, _icon1number_byte.Length)


                outstream.Position = 20
                Dim _pic0number_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(1))
                outstream.Write(_pic0number_byte, 0, _pic0number_byte.Length)

                outstream.Position = 24
                Dim _pic1number_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(1))
                outstream.Write(_pic1number_byte, 0, _pic1number_byte.Length)

                outstream.Position = 28
                Dim _snd0number_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(1))
                outstream.Write(_snd0number_byte, 0, _snd0number_byte.Length)

                outstream.Position = 32
                Dim _pspnumber_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(1))
                outstream.Write(_pspnumber_byte, 0, _pspnumber_byte.Length)

                outstream.Position = 36
                Dim _psarnumber_byte() As Byte = System.BitConverter.GetBytes(_fileoffsets(2))
                outstream.Write(_psarnumber_byte, 0, _psarnumber_byte.Length)

            End Using

        Catch _error As Exception
            If File.Exists(outputfile) Then File.Delete(outputfile)
            MessageBox.Show(_error.Message, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "About"
    Private Sub ButtonAbout_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ButtonAbout.Click

        ' Shown modally, so this form waits until About is closed.
        About.ShowDialog()
    End Sub
#End Region

#Region "Donate"
    Private Sub ButtonDonate_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ButtonDonate.Click

        ' Process.Start opens the donation page in the default browser; if that fails, a warning
        ' box shows the error instead of letting it escape the click handler.
        Try
            Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID")
        Catch _ex As Exception
            MessageBox.Show(_ex.Message, "Open Error!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub
#End Region

#Region "Create PBOOT"
    Private Sub ButtonCreate_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ButtonCreate.Click

        ' A title of at least one character and a title ID of at least nine are required, so that
        ' PrepareSFO has text for both replacements.
        If Not ValidString(InputTitle, 1) Then
            MessageBox.Show("Input Title is not valid!", "Confirmation!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If Not ValidString(InputTitleId, 9) Then
            MessageBox.Show("Input TitleID is not valid!", "Confirmation!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim dialog As New SaveFileDialog()

        With dialog
            ' Suggests PBOOT.PBP as the file name. RestoreDirectory puts the process's working
            ' directory back after the dialog closes.
            .FileName = "PBOOT.PBP"
            .RestoreDirectory = True
            .Filter = "PBOOT (*.pbp)|*.pbp"
            .OverwritePrompt = True

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                CreatePBOOT(.FileName)
            End If
        End With

    End Sub
#End Region

End Class
