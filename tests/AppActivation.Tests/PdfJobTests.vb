Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Public Class PdfJobTests
    ''' <summary>
    ''' Loading the unprotected two-image PDF adds one list row per image, each with status "OK" and
    ''' a distinct label. The source path is kept in the text box's Tag, and Save becomes enabled.
    ''' </summary>
    <Fact>
    Public Sub OpenListsEveryImageWithOk()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   Dim pdf As String = TestFiles.TwoImagePdf(ui.Folder)
                   form.LoadPdfImages(pdf)
                   Assert.Equal(2, form.lstVImage.Items.Count)
                   Assert.All(form.lstVImage.Items.Cast(Of ListViewItem)(), Sub(item) Assert.Equal("OK", item.SubItems(1).Text))
                   Assert.NotEqual(form.lstVImage.Items(0).Text, form.lstVImage.Items(1).Text)
                   Assert.Equal(pdf, form.txtSPDF.Tag)
                   Assert.True(form.cmdStart.Enabled)
               End Sub)
        ' Messages is read only after Run has joined the UI thread, so an empty list means no
        ' message box opened during the load.
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub DropTakesPdfsOnly()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   ' The drop handler is called directly, with a DragEventArgs whose FileDrop list
                   ' holds just the PNG path. A non-PDF must leave the list empty.
                   Ui.Raise(form, "txtSPDF_DragDrop", Dropped(TestFiles.GreenPng(ui.Folder)))
                   Assert.Equal(0, form.lstVImage.Items.Count)
                   Ui.Raise(form, "txtSPDF_DragDrop", Dropped(TestFiles.TwoImagePdf(ui.Folder)))
                   Assert.Equal(2, form.lstVImage.Items.Count)
               End Sub)
        ' Exactly one message: the PNG drop raised it, and the PDF drop that followed raised none.
        Assert.Equal({"Wrong File Format!: Only PDF file can be dropped here."}, ui.Messages)
    End Sub

    <Fact>
    Public Sub PdfWithoutImagesIsRefused()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   ' The PDF has a single blank page. The text box must fall back to its prompt
                   ' text, and Save must stay disabled.
                   form.LoadPdfImages(TestFiles.NoImagePdf(ui.Folder))
                   Assert.Equal("Select Source PDF", form.txtSPDF.Text)
                   Assert.False(form.cmdStart.Enabled)
               End Sub)
        Assert.Equal({"No Images Found!: Selected PDF file does not have any images!"}, ui.Messages)
    End Sub

    <Fact>
    Public Sub PasswordIsAskedUntilRightOrGivenUp()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   Dim pdf As String = TestFiles.TwoImagePdf(ui.Folder, "secret")
                   ' Wrong, try again, right.
                   ui.Inputs.Enqueue("wrong") : ui.Replies.Enqueue(DialogResult.Yes) : ui.Inputs.Enqueue("secret")
                   form.LoadPdfImages(pdf)
                   Assert.Equal(2, form.lstVImage.Items.Count)
                   ' Cancel, and wrong without trying again, leave the controls disabled.
                   form.lstVImage.Items.Clear()
                   ' Nothing makes Answer cancel the password form. Cancelling raises no message,
                   ' as the count of two at the end shows.
                   ui.Inputs.Enqueue(Nothing)
                   form.LoadPdfImages(pdf)
                   Assert.False(form.cmdStart.Enabled)
                   ' A wrong password followed by No gives up without another prompt, so the list
                   ' stays empty after the earlier Clear.
                   ui.Inputs.Enqueue("wrong") : ui.Replies.Enqueue(DialogResult.No)
                   form.LoadPdfImages(pdf)
                   Assert.False(form.cmdStart.Enabled)
                   Assert.Equal(0, form.lstVImage.Items.Count)
               End Sub)
        ' One "Wrong Password" box for each wrong entry: the first round and the last.
        Assert.Equal(2, ui.Messages.Count)
        Assert.All(ui.Messages, Sub(message) Assert.Equal("Wrong Password: Wrong password! would you like to try again?", message))
    End Sub

    <Fact>
    Public Sub ClickOnAnImageShowsItInThePreview()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   ' Only one password is queued, so a second prompt during the preview would be
                   ' cancelled and the load would not succeed.
                   ui.Inputs.Enqueue("secret")
                   form.LoadPdfImages(TestFiles.TwoImagePdf(ui.Folder, "secret"))
                   form.lstVImage.Items(1).Selected = True
                   Ui.Raise(form, "lstVImage_Click")
                   Dim preview As Bitmap = CType(form.picPDF.Image, Bitmap)
                   ' The PNG is lossless, so the centre pixel of the second row's image must match
                   ' blue exactly.
                   Assert.Equal(Color.Blue.ToArgb(), preview.GetPixel(preview.Width \ 2, preview.Height \ 2).ToArgb())
                   ' The JPEG, passed on as stored.
                   form.lstVImage.Items(0).Selected = True
                   Ui.Raise(form, "lstVImage_Click")
                   preview = CType(form.picPDF.Image, Bitmap)
                   ' JPEG compression shifts the red slightly, so only a range is checked: R above
                   ' 200 and G below 50.
                   Assert.True(preview.GetPixel(preview.Width \ 2, preview.Height \ 2).R > 200)
                   Assert.True(preview.GetPixel(preview.Width \ 2, preview.Height \ 2).G < 50)
               End Sub)
        ' The preview opens the file again with the password given at opening.
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub ReplaceAndClearMarkTheSelectedImage()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   form.LoadPdfImages(TestFiles.TwoImagePdf(ui.Folder))
                   ' With nothing selected, both Replace and Clear refuse with "No Image
                   ' Selected". These are the two messages checked at the end.
                   Ui.Raise(form, "cmdReplace_Click")
                   Ui.Raise(form, "cmdClear_Click")
                   Dim green As String = TestFiles.GreenPng(ui.Folder)
                   ' The file dialog opened by Replace takes this queued path. The row then shows
                   ' the file name, the status "Queue - Replace With", and the full path in its
                   ' Tag.
                   ui.Files.Enqueue(green)
                   form.lstVImage.Items(0).Selected = True
                   Ui.Raise(form, "cmdReplace_Click")
                   ' The selection is cleared first so that only the second row is selected when
                   ' Clear runs.
                   form.lstVImage.SelectedItems.Clear()
                   form.lstVImage.Items(1).Selected = True
                   Ui.Raise(form, "cmdClear_Click")
                   Assert.Equal({"green.png", "Queue - Replace With", green}, {form.lstVImage.Items(0).Text, form.lstVImage.Items(0).SubItems(1).Text, CStr(form.lstVImage.Items(0).Tag)})
                   Assert.Equal("Queue - Clear", form.lstVImage.Items(1).SubItems(1).Text)
               End Sub)
        Assert.Equal({"No Image Selected: Please select an item first!", "No Image Selected: Please select an item first!"}, ui.Messages)
    End Sub

    <Fact>
    Public Sub SaveStopsAtTheWatermarkCheckAndBehindItReplacesClearsAndMarksEveryPage()
        Dim ui As New Ui()
        Dim output As String = Path.Combine(ui.Folder, "out.pdf")
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   Dim pdf As String = TestFiles.TwoImagePdf(ui.Folder)
                   form.LoadPdfImages(pdf)
                   ' The placeholder watermark does not match the maker's checksum: the save stops there.
                   Ui.Raise(form, "cmdStart_Click")
                   ' Only the caption before the first colon is compared; the message text after
                   ' it is not pinned.
                   Assert.Equal({"Required File Has Been Modified!"}, ui.Messages.Select(Function(message) message.Split(":"c)(0)))

                   ' Behind the check, as cmdStart_Click goes on: clear the second image, replace the
                   ' first, then finish the document as the DEMO version does.
                   Dim pdfLib As New QPL_v1711.Library("")
                   ' The same steps the save takes are repeated by hand, with an empty password
                   ' because this PDF is unprotected. FindImages must run before GetImageID can
                   ' return IDs.
                   pdfLib.LoadFromFile(pdf, "")
                   pdfLib.FindImages()
                   ' ID 2 is the blue 60x60 image. Clearing keeps its size but blanks its samples,
                   ' which is why a 60x60 image still appears on page one.
                   pdfLib.ClearImage(pdfLib.GetImageID(2))
                   Dim newImageId As Integer = pdfLib.AddImageFromFile(TestFiles.GreenPng(ui.Folder), 0)
                   ' ID 1 is the red JPEG used on both pages. Replacing it on all pages puts the
                   ' 50x40 green image on each of them.
                   form.ReplaceImageOnAllPages(pdfLib, pdfLib.GetImageID(1), newImageId)
                   ' Finalizing with True adds the 400x400 watermark, a link annotation on each
                   ' page, and the document's Creator and Producer entries.
                   form.FinalizeDocument(pdfLib, True)
                   pdfLib.SaveToFile(output)
               End Sub)
        ' Nothing after the checksum refusal raised a message box.
        Assert.Single(ui.Messages)

        ' The output is opened for reading only, with PDFsharp in Import mode.
        Dim saved As PdfDocument = PdfReader.Open(output, PdfDocumentOpenMode.Import)
        ' For each page this builds its image sizes as "WxH" strings, sorted. For page one that
        ' gives "400x400", "50x40", "60x60".
        Dim sizes = saved.Pages.Cast(Of PdfPage)().Select(Function(page) Images(page).Select(Function(image) image.Elements.GetInteger("/Width") & "x" & image.Elements.GetInteger("/Height")).OrderBy(Function(size) size).ToArray()).ToArray()
        ' Green 50x40 in place of the red image, the blank 60x60, the 400x400 watermark.
        Assert.Equal({"400x400", "50x40", "60x60"}, sizes(0))
        Assert.Equal({"400x400", "50x40"}, sizes(1))
        ' The watermark keeps its file's transparency (the placeholder is fully transparent), so the page shows through.
        Dim watermark As PdfDictionary = Images(saved.Pages(0)).Single(Function(image) image.Elements.GetInteger("/Width") = 400)
        ' Every byte of the watermark's soft mask is 0, so it is fully transparent.
        Assert.All(CType(watermark.Elements.GetReference("/SMask").Value, PdfDictionary).Stream.UnfilteredValue, Sub(alpha) Assert.Equal(0, alpha))
        Dim blank As PdfDictionary = Images(saved.Pages(0)).Single(Function(image) image.Elements.GetInteger("/Width") = 60)
        ' The cleared image's samples are all 255.
        Assert.All(blank.Stream.UnfilteredValue, Sub(sample) Assert.Equal(255, sample))
        For Each page As PdfPage In saved.Pages
            ' The link annotation is expected as the first entry of each page's /Annots array.
            Dim link As PdfDictionary = CType(page.Elements.GetArray("/Annots").Elements.GetDictionary(0), PdfDictionary)
            Assert.Equal("https://www.contoso-software.example", link.Elements.GetDictionary("/A").Elements.GetString("/URI"))
        Next
        Assert.Equal("S-Ultra PDF Image Replacer", saved.Info.Creator)
        Assert.Contains("www.contoso-software.example", saved.Info.Elements.GetString("/Producer"))
    End Sub

    <Fact>
    Public Sub SaveOfAVanishedSourceIsRefused()
        Dim ui As New Ui()
        ui.Run(Sub()
                   Dim form As MainForm = ui.StartMainForm()
                   Dim pdf As String = TestFiles.TwoImagePdf(ui.Folder)
                   form.LoadPdfImages(pdf)
                   ' The source is deleted after loading, so the preview and the save both meet a
                   ' missing file.
                   File.Delete(pdf)
                   ' A preview that fails gives the Save button back.
                   form.lstVImage.Items(0).Selected = True
                   Ui.Raise(form, "lstVImage_Click")
                   ' After the failed preview, Save must be enabled again and carry its normal
                   ' caption.
                   Assert.True(form.cmdStart.Enabled)
                   Assert.Equal("&Save Updated PDF File", form.cmdStart.Text)
                   Ui.Raise(form, "cmdStart_Click")
               End Sub)
        ' The first message comes from the failed preview; only its caption is pinned. The second
        ' comes from the refused save.
        Assert.Equal("Critical Error!!", ui.Messages(0).Split(":"c)(0))
        Assert.Equal("Source File Not Found!: Sorry, your selected source PDF file does not exist anymore! Please chose another.", ui.Messages(1))
    End Sub

    ''' <summary>
    ''' Builds drop arguments the way a file drop delivers them: a FileDrop data object holding a
    ''' one-path array, zero key state and position, all effects allowed, and none chosen.
    ''' </summary>
    Private Shared Function Dropped(ByVal file As String) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    End Function

    ''' <summary>
    ''' Resolves each entry of the page's /XObject resources and keeps only those whose /Subtype is
    ''' /Image, leaving form XObjects out.
    ''' </summary>
    Private Shared Function Images(ByVal page As PdfPage) As IEnumerable(Of PdfDictionary)
        Dim xObjects As PdfDictionary = page.Resources.Elements.GetDictionary("/XObject")
        Return xObjects.Elements.Keys.Select(Function(name) CType(xObjects.Elements.GetReference(name).Value, PdfDictionary)).Where(Function(item) item.Elements.GetName("/Subtype") = "/Image")
    End Function
End Class
