' Stand-in for the PDF library wrapper QPL_v1711.Library: the members the program calls,
' handing the PDF work on to PDFsharp. Image IDs are the PDF object numbers of the images.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.Advanced
Imports PdfSharp.Pdf.IO

Namespace QPL_v1711
    Public Class Library
        ' Document-information keys by the numbers the program passes to SetInformation.
        Private Shared ReadOnly InfoKeys As New Dictionary(Of Integer, String) From {{5, "/Creator"}, {6, "/Producer"}}

        Private doc As PdfDocument
        Private ReadOnly foundIds As New List(Of Integer)
        Private ReadOnly imageObjects As New Dictionary(Of Integer, PdfDictionary)
        Private ReadOnly addedImages As New Dictionary(Of Integer, XImage)
        Private selectedId As Integer
        Private page As PdfPage

        ''' <summary>dllPath names the native library the real wrapper loads; PDFsharp needs none.</summary>
        Public Sub New(ByVal dllPath As String)
        End Sub

        ''' <summary>The key in the program is a placeholder: nothing is unlocked and no member depends on it.</summary>
        Public Function UnlockKey(ByVal licenseKey As String) As Integer
            Return 0
        End Function

        ''' <summary>1 when the file opens with that password ("" for none), else 0.</summary>
        Public Function LoadFromFile(ByVal fileName As String, ByVal password As String) As Integer
            Try
                doc = PdfReader.Open(fileName, password, PdfDocumentOpenMode.Modify)
                Return 1
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Function EncryptionStatus() As Integer
            Return If(doc.SecuritySettings.IsEncrypted, 1, 0)
        End Function

        Public Function Decrypt() As Integer
            doc.SecurityHandler.SetEncryptionToNoneAndResetPasswords()
            Return If(doc.SecuritySettings.IsEncrypted, 0, 1)
        End Function

        ''' <summary>Lists the distinct images the pages use, in page and resource order.</summary>
        Public Function FindImages() As Integer
            foundIds.Clear()
            For Each pdfPage As PdfPage In doc.Pages
                Dim xObjects As PdfDictionary = pdfPage.Resources.Elements.GetDictionary("/XObject")
                If xObjects Is Nothing Then Continue For
                For Each name As String In xObjects.Elements.Keys
                    Dim reference As PdfReference = xObjects.Elements.GetReference(name)
                    Dim image As PdfDictionary = If(reference Is Nothing, Nothing, TryCast(reference.Value, PdfDictionary))
                    If image Is Nothing OrElse image.Elements.GetName("/Subtype") <> "/Image" OrElse foundIds.Contains(reference.ObjectNumber) Then Continue For
                    foundIds.Add(reference.ObjectNumber)
                    imageObjects(reference.ObjectNumber) = image
                Next
            Next
            Return foundIds.Count
        End Function

        Public Function GetImageID(ByVal index As Integer) As Integer
            Return foundIds(index - 1)
        End Function

        ''' <summary>
        ''' Any ID is accepted and 1 returned, even one FindImages or AddImageFromFile never
        ''' produced, whereas the library returns 0 for an image ID it does not know; the stub's
        ''' error appears only later, as a KeyNotFoundException in SaveImageToFile.
        ''' </summary>
        Public Function SelectImage(ByVal imageId As Integer) As Integer
            selectedId = imageId
            Return 1
        End Function

        ''' <summary>Writes the selected image as JPEG (as stored) or, for 8-bit gray or RGB samples, as a bitmap.</summary>
        Public Function SaveImageToFile(ByVal imageFileName As String) As Integer
            Dim image As PdfDictionary = imageObjects(selectedId)
            Dim filter As PdfItem = image.Elements.GetValue("/Filter")
            If TypeOf filter Is PdfArray AndAlso DirectCast(filter, PdfArray).Elements.Count = 1 Then filter = DirectCast(filter, PdfArray).Elements(0)
            If filter?.ToString() = "/DCTDecode" Then
                File.WriteAllBytes(imageFileName, image.Stream.Value)
                Return 1
            End If
            Dim width As Integer = image.Elements.GetInteger("/Width"), height As Integer = image.Elements.GetInteger("/Height")
            Dim samples As Byte() = image.Stream.UnfilteredValue
            Dim components As Integer = samples.Length \ (width * height)
            Using bitmap As New Bitmap(width, height, PixelFormat.Format24bppRgb)
                Dim data As BitmapData = bitmap.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
                Dim row(data.Stride - 1) As Byte
                For y As Integer = 0 To height - 1
                    For x As Integer = 0 To width - 1
                        Dim source As Integer = (y * width + x) * components
                        row(x * 3 + 2) = samples(source)
                        row(x * 3 + 1) = samples(source + If(components >= 3, 1, 0))
                        row(x * 3) = samples(source + If(components >= 3, 2, 0))
                    Next
                    Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, data.Stride)
                Next
                bitmap.UnlockBits(data)
                Using output As New MemoryStream
                    bitmap.Save(output, ImageFormat.Bmp)
                    File.WriteAllBytes(imageFileName, output.ToArray())
                End Using
            End Using
            Return 1
        End Function

        ''' <summary>Blanks the image wherever it is used: same size, white.</summary>
        Public Function ClearImage(ByVal imageId As Integer) As Integer
            Dim image As PdfDictionary = imageObjects(imageId)
            Dim white(image.Elements.GetInteger("/Width") * image.Elements.GetInteger("/Height") * 3 - 1) As Byte
            For i As Integer = 0 To white.Length - 1
                white(i) = 255
            Next
            For Each key As String In {"/Filter", "/DecodeParms", "/SMask", "/Mask", "/Decode", "/ImageMask"}
                image.Elements.Remove(key)
            Next
            image.Elements.SetName("/ColorSpace", "/DeviceRGB")
            image.Elements.SetInteger("/BitsPerComponent", 8)
            image.Stream.Value = white
            image.Stream.Zip()
            Return 1
        End Function

        ''' <summary>Adds a .bmp, .jpg, .gif or .png file as a new image, keeping its transparency, selects it and returns its ID.</summary>
        Public Function AddImageFromFile(ByVal imageFileName As String, ByVal options As Integer) As Integer
            Dim png As New MemoryStream
            Using source As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(imageFileName))), flat As New Bitmap(source.Width, source.Height), canvas As Graphics = Graphics.FromImage(flat)
                canvas.DrawImage(source, 0, 0, source.Width, source.Height)
                flat.Save(png, ImageFormat.Png)
            End Using
            png.Position = 0
            Dim picture As XImage = XImage.FromStream(png)
            Dim added As New PdfImage(doc, picture)
            doc.Internals.AddObject(added)
            selectedId = added.Internals.ObjectNumber
            imageObjects(selectedId) = added
            addedImages(selectedId) = picture
            Return selectedId
        End Function

        Public Function PageCount() As Integer
            Return doc.PageCount
        End Function

        Public Function SelectPage(ByVal pageNumber As Integer) As Integer
            page = doc.Pages(pageNumber - 1)
            Return 1
        End Function

        Public Function PageWidth() As Double
            Return page.Width.Point
        End Function

        Public Function PageHeight() As Double
            Return page.Height.Point
        End Function

        ''' <summary>The program sets 1: coordinates from the top left, as XGraphics takes them.</summary>
        Public Function SetOrigin(ByVal newOrigin As Integer) As Integer
            Return 1
        End Function

        ''' <summary>Draws the selected image into the box, keeping its proportions; align 0 left/top, 1 centre, 2 right/bottom.</summary>
        Public Function FitImage(ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double, ByVal hAlign As Integer, ByVal vAlign As Integer, ByVal rotation As Integer) As Integer
            ' The rotation argument is ignored, and only an image added through AddImageFromFile
            ' can be drawn, since only those are in addedImages; the library draws any selected
            ' image and applies the requested rotation.
            Dim picture As XImage = addedImages(selectedId)
            Dim scale As Double = Math.Min(width / picture.PixelWidth, height / picture.PixelHeight)
            Dim drawWidth As Double = picture.PixelWidth * scale, drawHeight As Double = picture.PixelHeight * scale
            Using gfx As XGraphics = XGraphics.FromPdfPage(page, XGraphicsPdfPageOptions.Append)
                gfx.DrawImage(picture, left + (width - drawWidth) * hAlign / 2, top + (height - drawHeight) * vAlign / 2, drawWidth, drawHeight)
            End Using
            Return 1
        End Function

        Public Function AddLinkToWeb(ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double, ByVal link As String, ByVal options As Integer) As Integer
            page.AddWebLink(New PdfRectangle(New XRect(left, page.Height.Point - top - height, width, height)), link)
            Return 1
        End Function

        Public Function SetInformation(ByVal key As Integer, ByVal newValue As String) As Integer
            ' Only keys 5 and 6 are mapped, so any other key throws KeyNotFoundException here,
            ' whereas the library accepts further document-information keys.
            doc.Info.Elements.SetString(InfoKeys(key), newValue)
            Return 1
        End Function

        ''' <summary>On the selected page, uses the new image wherever the old one was.</summary>
        Public Function ReplaceImage(ByVal originalImageId As Integer, ByVal newImageId As Integer) As Integer
            Dim xObjects As PdfDictionary = page.Resources.Elements.GetDictionary("/XObject")
            If xObjects Is Nothing Then Return 0
            For Each name As String In New List(Of String)(xObjects.Elements.Keys)
                Dim reference As PdfReference = xObjects.Elements.GetReference(name)
                If reference IsNot Nothing AndAlso reference.ObjectNumber = originalImageId Then xObjects.Elements.SetReference(name, imageObjects(newImageId))
            Next
            Return 1
        End Function

        Public Function SaveToFile(ByVal fileName As String) As Integer
            doc.Save(fileName)
            Return 1
        End Function
    End Class
End Namespace
