Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Pages made bitonal at a new DPI and written as CCITT4 TIFFs, through the steps that fnConvert
''' joins (its closing message box is left out), and the form's public saveToExistingFile and
''' setResolution.
''' </summary>
Public Class ConvertTests

    ''' <summary>Writes an uncompressed 8-bit grey TIFF with one page per bitmap at dpi.</summary>
    Private Shared Function WriteGreyTiff(ByVal dpi As Integer, ByVal ParamArray pages() As Bitmap) As String
        ' Each call writes a fresh file under a random name in the temp folder, so tests never
        ' share a file. The caller deletes it.
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".tif")
        Using w As New BinaryWriter(IO.File.Create(file))
            ' These are the little-endian TIFF header bytes "II" and 42, written as one Int32. The
            ' following 8 is the offset of the first IFD, which sits right after the header.
            w.Write(&H2A4949)
            w.Write(8)
            For p As Integer = 0 To pages.Length - 1
                Dim page As Bitmap = pages(p)
                ' The IFD of 12 entries, then two resolutions, then the pixels.
                Dim rationals As Integer = CInt(w.BaseStream.Position) + 2 + 12 * 12 + 4
                Dim pixels As Integer = rationals + 16
                ' Entries are TIFF tags in ascending order, as TIFF requires, so keep the order
                ' when adding one. Compression is 1 (none) and photometric is 1 (zero is black).
                ' There is one strip of Height rows and Width*Height bytes, and the resolution
                ' unit is 2 (inch).
                Dim entries(,) As Integer = {{256, page.Width}, {257, page.Height}, {258, 8}, {259, 1}, {262, 1}, {273, pixels}, {277, 1},
                    {278, page.Height}, {279, page.Width * page.Height}, {282, rationals}, {283, rationals + 8}, {296, 2}}
                w.Write(CShort(12))
                For e As Integer = 0 To 11
                    w.Write(CShort(entries(e, 0)))
                    ' Tags 282 and 283 are RATIONAL (type 5), so their value field holds an offset
                    ' to the two rationals. Every other tag is a LONG (type 4) holding its value
                    ' directly.
                    w.Write(CShort(If(entries(e, 0) >= 282 AndAlso entries(e, 0) <= 283, 5, 4)))
                    w.Write(1)
                    w.Write(entries(e, 1))
                Next
                ' An offset of 0 ends the IFD chain. Otherwise the next IFD begins right after
                ' this page's pixels; for a 40x30 first page that is 174 + 1200 = 1374.
                w.Write(If(p = pages.Length - 1, 0, pixels + page.Width * page.Height))
                ' Each resolution is written as the rational dpi/1.
                w.Write(dpi) : w.Write(1) : w.Write(dpi) : w.Write(1)
                For y As Integer = 0 To page.Height - 1
                    For x As Integer = 0 To page.Width - 1
                        ' Brightness runs from 0 to 1, so black is written as 0 and white as 255.
                        ' This matches photometric 1.
                        w.Write(CByte(page.GetPixel(x, y).GetBrightness() * 255))
                    Next
                Next
            Next
        End Using
        Return file
    End Function

    ''' <summary>A white page of the given size with a black square at its top left corner.</summary>
    Private Shared Function Page(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim bmp As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' The 10x10 black square is what the pixel checks sample. It stays clear of (30,25)
            ' even after the page is doubled to 20x20.
            g.FillRectangle(Brushes.Black, 0, 0, 10, 10)
        End Using
        Return bmp
    End Function

    ''' <summary>The steps of fnConvert for one file.</summary>
    Private Shared Sub Convert(ByVal form As frmTIFFDPIConvertor, ByVal file As String)
        ' Image.FromFile keeps the file open until disposed. The image is released before the same
        ' path is loaded and then overwritten by saveMultipage.
        Dim inImage1 As Image = Image.FromFile(file, False)
        ' originalResolution must be set before loadImage, taken from the first frame's horizontal
        ' resolution.
        form.GetType().GetField("originalResolution", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, CDbl(inImage1.HorizontalResolution))
        inImage1.Dispose()
        FormTests.CallPrivate(form, "loadImage", file)
        Dim pages As Image() = form.GetType().GetField("scannedImages", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        ' Pages are written back over the input path.
        Assert.True(form.saveMultipage(pages, file, "TIFF"))
    End Sub

    <Theory>
    <InlineData(1, True)>
    <InlineData(3, False)>
    Public Sub PagesBecomeBitonalAtTheNewDpi(ByVal pageCount As Integer, ByVal resize As Boolean)
        Dim pages(pageCount - 1) As Bitmap
        For p As Integer = 0 To pageCount - 1
            pages(p) = Page(40, 30)
        Next
        Dim file As String = WriteGreyTiff(100, pages)
        Dim form As New frmTIFFDPIConvertor()
        form.txtDPI.Text = "200"
        form.chkResize.Checked = resize
        Convert(form, file)
        ' Going from 100 to 200 DPI with resizing doubles each side. Without resizing the pixel
        ' size stays at 40x30.
        Dim scale As Integer = If(resize, 2, 1)
        Using result As Image = Image.FromFile(file)
            Assert.Equal(pageCount, result.GetFrameCount(FrameDimension.Page))
            For p As Integer = 0 To pageCount - 1
                result.SelectActiveFrame(FrameDimension.Page, p)
                Dim bmp As New Bitmap(result)
                Assert.Equal(200.0F, result.HorizontalResolution)
                Assert.Equal({40 * scale, 30 * scale}, {result.Width, result.Height})
                ' Tag 258 (bits per sample) must be 1, and tag 259 (compression) must be 4, which
                ' is CCITT Group 4.
                Assert.Equal(1, BitConverter.ToInt16(result.GetPropertyItem(258).Value, 0))
                Assert.Equal(4, BitConverter.ToInt16(result.GetPropertyItem(259).Value, 0))
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(2, 2).ToArgb())
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(30, 25).ToArgb())
            Next
        End Using
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub RedInkBecomesBlackAndPaperWhite()
        ' Red fills columns 0 to 7 and white fills columns 8 to 15. Points (3,3) and (12,3) sample
        ' one half each.
        Dim bmp As New Bitmap(16, 8, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Red, 0, 0, 8, 8)
        End Using
        Dim form As New frmTIFFDPIConvertor()
        form.chkResize.Checked = False
        Dim result As Bitmap = form.ConvertToBitonal(bmp)
        Assert.Equal(PixelFormat.Format1bppIndexed, result.PixelFormat)
        Assert.Equal(Color.Black.ToArgb(), result.GetPixel(3, 3).ToArgb())
        Assert.Equal(Color.White.ToArgb(), result.GetPixel(12, 3).ToArgb())
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub NewPagesFollowTheExistingOnesAndSetResolutionGives600Square(ByVal resize As Boolean)
        Dim file As String = WriteGreyTiff(100, Page(40, 30), Page(40, 30))
        ' The test reads Backup.tif from the file's own folder. The working directory is switched
        ' there for the call and restored afterwards.
        Dim folder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Path.GetDirectoryName(file)
        Dim form As New frmTIFFDPIConvertor()
        form.chkResize.Checked = resize
        ' ResizeScheme is set to 2.0, so a resized new page comes out twice its size.
        form.GetType().GetField("ResizeScheme", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, 2.0)
        Assert.True(form.saveToExistingFile(file, {Page(20, 16)}, "TIFF"))
        Environment.CurrentDirectory = folder
        Dim scale As Integer = If(resize, 2, 1)
        Using result As Image = Image.FromFile(file)
            ' The two existing pages plus one new page make three frames. The new page is frame 2.
            Assert.Equal(3, result.GetFrameCount(FrameDimension.Page))
            result.SelectActiveFrame(FrameDimension.Page, 2)
            ' Each new page is resized once.
            Assert.Equal({20 * scale, 16 * scale}, {result.Width, result.Height})
        End Using
        Using backup As Image = Image.FromFile(Path.Combine(Path.GetDirectoryName(file), "Backup.tif"))
            ' The backup holds only the two pages that were there before the save.
            Assert.Equal(2, backup.GetFrameCount(FrameDimension.Page))
        End Using
        IO.File.Delete(file)
        IO.File.Delete(Path.Combine(Path.GetDirectoryName(file), "Backup.tif"))
        ' A 40x30 bitmap comes back as 600x600, so the output size does not follow the input size.
        Assert.Equal(New Size(600, 600), form.setResolution(New Bitmap(40, 30, PixelFormat.Format24bppRgb)).Size)
    End Sub

End Class
