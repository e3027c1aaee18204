Imports System.Drawing.Imaging
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

''' <summary>Input files made for the tests: PDFs with and without images, and image files.</summary>
Friend Module TestFiles
    ''' <summary>
    ''' Two pages: a red 120x80 JPEG on both, its filter a one-element array as some writers store
    ''' it, and a blue 60x60 PNG on the first; password "" for none.
    ''' </summary>
    Public Function TwoImagePdf(ByVal folder As String, Optional ByVal password As String = "") As String
        Dim document As New PdfDocument()
        ' The red image is encoded as a JPEG and the blue one as a PNG, both through Picture.
        ' Their pixel sizes, 120x80 and 60x60, are what the save test checks.
        Dim red As XImage = Picture(Color.Red, 120, 80, ImageFormat.Jpeg), blue As XImage = Picture(Color.Blue, 60, 60, ImageFormat.Png)
        Using gfx As XGraphics = XGraphics.FromPdfPage(document.AddPage())
            ' The red image is drawn at twice its pixel size. The image keeps 120x80 as its /Width
            ' and /Height, whatever size it is drawn at.
            gfx.DrawImage(red, 50, 50, 240, 160)
            gfx.DrawImage(blue, 50, 300, 120, 120)
        End Using
        Using gfx As XGraphics = XGraphics.FromPdfPage(document.AddPage())
            ' The same XImage is drawn on the second page, so the red image appears on both pages.
            gfx.DrawImage(red, 100, 100, 120, 80)
        End Using
        Dim xObjects As PdfDictionary = document.Pages(0).Resources.Elements.GetDictionary("/XObject")
        ' The first key of page one's /XObject dictionary is taken as the red image, which was
        ' drawn first.
        Dim jpeg As PdfDictionary = CType(xObjects.Elements.GetReference(xObjects.Elements.Keys.First()).Value, PdfDictionary)
        jpeg.Elements("/Filter") = New PdfArray(document, New PdfName("/DCTDecode"))
        ' Setting a user password makes PDFsharp encrypt the file on save. An empty password
        ' leaves it unprotected.
        If password <> "" Then document.SecuritySettings.UserPassword = password
        ' The file name depends on whether there is a password, so a locked and an unlocked file
        ' can sit in the same folder.
        Dim file As String = Path.Combine(folder, If(password = "", "two-images.pdf", "locked.pdf"))
        document.Save(file)
        Return file
    End Function

    Public Function NoImagePdf(ByVal folder As String) As String
        Dim document As New PdfDocument()
        document.AddPage()
        Dim file As String = Path.Combine(folder, "no-images.pdf")
        document.Save(file)
        Return file
    End Function

    Public Function GreenPng(ByVal folder As String) As String
        Dim file As String = Path.Combine(folder, "green.png")
        Using bitmap As New Bitmap(50, 40), canvas As Graphics = Graphics.FromImage(bitmap)
            ' 50x40 green, the size the save test expects in place of the red image.
            canvas.Clear(Color.FromArgb(0, 128, 0))
            bitmap.Save(file, ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Function Picture(ByVal fill As Color, ByVal width As Integer, ByVal height As Integer, ByVal format As ImageFormat) As XImage
        Dim data As New MemoryStream()
        Using bitmap As New Bitmap(width, height), canvas As Graphics = Graphics.FromImage(bitmap)
            canvas.Clear(fill)
            bitmap.Save(data, format)
        End Using
        ' Saving leaves the stream at its end, so it is rewound before XImage reads it.
        data.Position = 0
        Return XImage.FromStream(data)
    End Function
End Module
