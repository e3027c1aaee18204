' Stand-in for the image converter the program starts as SI.dll. Takes
'   "<image>" /ini="<folder>\" /gray /jpgq=<quality> /silent /convert="<output.jpg>"
' and writes the image as a JPEG at that quality, in grayscale when /gray is given.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Module Converter
    Function Main(ByVal args As String()) As Integer
        Dim source As String = args(0), output As String = Nothing, quality As Long, gray As Boolean
        ' Only /convert, /jpgq and /gray are read, and /ini and /silent are skipped, whereas the
        ' converter this imitates loads its settings from the /ini folder.
        For Each arg As String In args
            If arg.StartsWith("/convert=") Then
                output = arg.Substring(9).Trim(""""c)
            ElseIf arg.StartsWith("/jpgq=") Then
                quality = Long.Parse(arg.Substring(6))
            ElseIf arg = "/gray" Then
                gray = True
            End If
        Next

        Using original As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(source))), picture As New Bitmap(original.Width, original.Height, PixelFormat.Format24bppRgb)
            Using canvas As Graphics = Graphics.FromImage(picture)
                canvas.Clear(Color.White)
                canvas.DrawImage(original, 0, 0, original.Width, original.Height)
            End Using
            If gray Then ToGray(picture)
            Dim jpeg As ImageCodecInfo = Array.Find(ImageCodecInfo.GetImageEncoders(), Function(codec) codec.FormatID = ImageFormat.Jpeg.Guid)
            Dim settings As New EncoderParameters(1)
            settings.Param(0) = New EncoderParameter(Encoder.Quality, quality)
            Using result As New MemoryStream
                picture.Save(result, jpeg, settings)
                File.WriteAllBytes(output, result.ToArray())
            End Using
        End Using
        Return 0
    End Function

    ''' <summary>Replaces each pixel by its luminance (ITU-R BT.601 weights).</summary>
    Private Sub ToGray(ByVal picture As Bitmap)
        Dim data As BitmapData = picture.LockBits(New Rectangle(0, 0, picture.Width, picture.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        Dim pixels(data.Stride * picture.Height - 1) As Byte
        Marshal.Copy(data.Scan0, pixels, 0, pixels.Length)
        For y As Integer = 0 To picture.Height - 1
            For x As Integer = y * data.Stride To y * data.Stride + picture.Width * 3 - 1 Step 3
                Dim luminance As Byte = CByte(Math.Min(255, 0.114 * pixels(x) + 0.587 * pixels(x + 1) + 0.299 * pixels(x + 2)))
                pixels(x) = luminance : pixels(x + 1) = luminance : pixels(x + 2) = luminance
            Next
        Next
        Marshal.Copy(pixels, 0, data.Scan0, pixels.Length)
        picture.UnlockBits(data)
    End Sub
End Module
