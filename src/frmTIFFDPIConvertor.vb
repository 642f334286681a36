' Collects TIFF paths in a list box, either one at a time or by a recursive folder scan, and on
' confirmation rewrites each file in place as a 1-bit CCITT Group 4 TIFF stamped with the DPI
' typed in txtDPI. When chkResize is ticked, the pixel size is also scaled by the ratio of the new
' DPI to the original. For each file, fnConvert reads the original horizontal resolution into
' originalResolution. loadImage then derives ResizeScheme from it and splits the frames into
' standalone images in scannedImages, and saveMultipage passes each through ConvertToBitonal
' before writing them back as pages. That order matters because each step reads a field set by the
' one before. saveToExistingFile and its two helpers instead append new pages to an existing TIFF
' through a temporary file that then replaces the target.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Point
Imports System.Runtime.InteropServices
Imports System.IO
Public Class frmTIFFDPIConvertor

    Private curF As Integer
    Private finishX As Integer
    Private finishY As Integer
    Private startX As Integer
    Private startY As Integer
    Private up As Point
    Private down As Point
    Private strFilePath As String
    Private strPath As String
    Private strFileName As String
    Private g As Graphics
    Private totFrame As Integer
    Private frameCount As String
    Private pageNo As Integer
    Private objImage As Image
    Private ifSaved As Boolean = False
    Private isDelete As Boolean = True
    Private isEdit As Boolean = False
    Private firstPanel As Integer = 0
    Private PanelContainer As New List(Of Panel)
    ''' <summary>
    ''' One decoded image per frame of the file being converted. loadImage fills it and
    ''' saveMultipage replaces each slot with its bitonal version and disposes it; fnConvert drops
    ''' the array after each file.
    ''' </summary>
    Private scannedImages() As Image
    Private returnImage As Bitmap = Nothing
    Private iScannedImagesIndex As Integer
    ''' <summary>
    ''' Horizontal DPI of the current file, read before loadImage runs, because loadImage divides
    ''' the target DPI by it.
    ''' </summary>
    Private originalResolution As Double
    ''' <summary>
    ''' Ratio of target DPI to original DPI, used by ConvertToBitonal when resizing; for example,
    ''' 300 typed over an original of 200 gives 1.5, so a 1000 x 800 page becomes 1500 x 1200.
    ''' </summary>
    Private ResizeScheme As Double
    ''' <summary>
    ''' Scratch size written by ConvertToBitonal each time it resizes; it is the original size times
    ''' ResizeScheme.
    ''' </summary>
    Private ResizeWidth As Double
    Private ResizeHeight As Double

    ''' <summary>
    ''' Appends the chosen path without checking for it already being listed, so a path added twice
    ''' is converted twice; the count label set here is later read back as the batch size.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Me.LstFiles.Items.Add(OpenFileDialog1.FileName)
        lbl_NoOfFiles.Text = LstFiles.Items.Count
    End Sub


    ''' <summary>
    ''' FileName is cleared so the dialog does not preselect the previous pick; the chosen path is
    ''' handled in OpenFileDialog1_FileOk.
    ''' </summary>
    Private Sub BtnFileSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFileSelect.Click
        OpenFileDialog1.DefaultExt = "tif"
        OpenFileDialog1.Filter = "Tif files(*.tif;*.tiff)|*.tif"
        OpenFileDialog1.Title = "Select Text Files To Convert"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' The user's answer travels as the string returned by MsgDuplicateConfirm into the shared
    ''' Double Response before being compared with MsgBoxResult.Yes; any other answer leaves the
    ''' files untouched.
    ''' </summary>
    Private Sub btnConvertDPI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvertDPI.Click
        If LstFiles.Items.Count = 0 Then
            MsgBox("No file to be convert !", MsgBoxStyle.Exclamation, "Alert")
            Exit Sub
        End If
        Response = MsgDuplicateConfirm(Me)
        If Response = MsgBoxResult.Yes Then
            fnConvert()
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Converts every listed file in list order, overwriting each path with its converted version.
    ''' The controls are disabled for the run and re-enabled on both success and failure, and
    ''' Application.DoEvents lets the labels repaint because the loop runs on the UI thread. An
    ''' exception stops the batch at that file, and files converted before it stay converted.
    ''' </summary>
    Private Sub fnConvert()
        ' StartTime marks the start of the batch and StopTime the end of each file, so the elapsed
        ' text is cumulative seconds.
        Static StartTime, StopTime As DateTime
        Dim i As Integer = 0

        Try
            With ProgressBar1
                ' The maximum comes from the count label's text, so that label must match the list
                ' count; the add, remove and folder handlers keep it in step.
                .Maximum = lbl_NoOfFiles.Text
                .Minimum = 0
                .Value = 0
            End With
            StartTime = Now
            lblElapsed.Text = ""
            lblMessage.Text = "In progress of converting files, Please wait..."
            BtnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            btnConvertDPI.Enabled = False
            BtnFileSelect.Enabled = False
            BtnFolderMerge.Enabled = False
            LstFiles.Enabled = False
            txtDPI.Enabled = False
            chkResize.Enabled = False
            Application.DoEvents()
            For i = 0 To LstFiles.Items.Count - 1
                Dim multipageExportPath As String = ""
                multipageExportPath = Path.GetFullPath(LstFiles.Items.Item(i))
                ' The file is opened only to read its horizontal resolution and is disposed at
                ' once so loadImage can open it again.
                Dim inImage1 As Image = Image.FromFile(multipageExportPath, False)
                originalResolution = inImage1.HorizontalResolution
                inImage1.Dispose()
                loadImage(multipageExportPath)
                ' saveMultipage writes to the very path it was read from; this works because
                ' loadImage has already copied every frame into memory and disposed the image that
                ' held the file open.
                saveMultipage(scannedImages, multipageExportPath, "TIFF")
                StopTime = Now
                Dim span As TimeSpan = StopTime.Subtract(StartTime)
                ' Seconds since the batch started, not since this file started.
                lblElapsed.Text = span.TotalSeconds.ToString("0")
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' Whole percent of files done; for example, 3 of 8 gives Int(37.5) = 37 %.
                lblMessage.Text = "In progress of convert files.  Complete " & Int((ProgressBar1.Value / lbl_NoOfFiles.Text) * 100) & " %"
                Application.DoEvents()
                ' The frames in the array were already disposed by saveMultipage, so only the
                ' reference is released here.
                scannedImages = Nothing
                System.GC.Collect()
                While returnImage IsNot Nothing

                    returnImage.Dispose()
                    returnImage = Nothing

                End While
            Next i
            BtnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            btnConvertDPI.Enabled = True
            BtnFileSelect.Enabled = True
            BtnFolderMerge.Enabled = True
            LstFiles.Enabled = True
            txtDPI.Enabled = True
            chkResize.Enabled = True
            Dim msg As String = lbl_NoOfFiles.Text & " Image(s) convert succesfully"
            MsgBox(msg, MsgBoxStyle.Information, "Convert")
        Catch ex As Exception
            ' A loadImage that fails part way leaves objImage holding the file.
            While objImage IsNot Nothing
                objImage.Dispose()
                objImage = Nothing
            End While
            ' Err.Description carries the caught exception's message, including the suffix that
            ' saveMultipage appends.
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Error")
            BtnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            btnConvertDPI.Enabled = True
            BtnFileSelect.Enabled = True
            BtnFolderMerge.Enabled = True
            LstFiles.Enabled = True
            txtDPI.Enabled = True
            chkResize.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Holds the confirmation answer from btnConvertDPI_Click; being Shared, it is one value for
    ''' every instance of the form.
    ''' </summary>
    Public Shared Response As Double
    ''' <summary>
    ''' Returns False only when bmp is Nothing; otherwise it returns True or throws. Every frame is
    ''' first swapped for its 1bpp version, which CCITT4 compression needs. A single frame is saved
    ''' with compression only. Several frames are saved as the first frame with MultiFrame, each
    ''' later one appended with FrameDimensionPage, and a final Flush that completes and closes the
    ''' file.
    ''' </summary>
    Function saveMultipage(ByVal bmp() As Image, ByVal location As String, ByVal type As String) As Boolean

        If Not bmp Is Nothing Then
            Try
                ' Matches the name exactly against each installed encoder's FormatDescription;
                ' with no match the encoder is Nothing.
                Dim encoderInfo As ImageCodecInfo = getCodecForstring(type)
                For i As Integer = 0 To bmp.Length - 1
                    If bmp(i) Is Nothing Then
                        Continue For
                    End If
                    ' ConvertToBitonal disposes the image it is given, so the slot must be
                    ' overwritten with the returned bitmap and the old one never touched again.
                    bmp(i) = ConvertToBitonal(bmp(i))
                Next
                If bmp.Length = 1 Then
                    Dim encoderParams As New EncoderParameters(1)
                    encoderParams.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionCCITT4)
                    bmp(0).Save(location, encoderInfo, encoderParams)
                ElseIf bmp.Length > 1 Then
                    Dim encoderParams As New EncoderParameters(2)
                    encoderParams.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionCCITT4)
                    encoderParams.Param(1) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.MultiFrame)
                    ' Any existing file at the path is removed before the first frame is written.
                    File.Delete(location)
                    bmp(0).Save(location, encoderInfo, encoderParams)

                    For i As Integer = 1 To bmp.Length - 1
                        If bmp(i) Is Nothing Then
                            Continue For
                        End If
                        encoderParams.Param(0) = New EncoderParameter(Encoder.Compression, EncoderValue.CompressionCCITT4)
                        encoderParams.Param(1) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.FrameDimensionPage)
                        ' Each later frame is appended into the file that the Save of bmp(0)
                        ' opened; empty slots are skipped and so leave no page.
                        bmp(0).SaveAdd(bmp(i), encoderParams)

                    Next
                    ' Flush ends the multi-frame write; until it runs, the file opened by the
                    ' first Save stays open.
                    encoderParams.Param(0) = New EncoderParameter(Encoder.SaveFlag, EncoderValue.Flush)
                    bmp(0).SaveAdd(encoderParams)
                End If
                For i As Integer = 0 To bmp.Length - 1
                    ' The loop body runs at most once per slot because it sets the slot to
                    ' Nothing.
                    While (Not (bmp(i)) Is Nothing)
                        bmp(i).Dispose()
                        bmp(i) = Nothing
                    End While
                Next
                Return True
            Catch ex As Exception
                ' The rethrown exception keeps only the message text, with a suffix added; the
                ' original exception type is not passed on.
                Throw New Exception(ex.Message + "  Error in saving as multipage ")
            End Try

        End If
        Return False
    End Function
    ''' <summary>
    ''' Linear, case-sensitive search of the installed GDI+ encoders by format description; it
    ''' returns Nothing when none matches.
    ''' </summary>
    Private Function getCodecForstring(ByVal type As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim encoders As ImageCodecInfo()
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For j As Integer = 0 To encoders.Length - 1
            If encoders(j).FormatDescription.Equals(type) Then
                Return encoders(j)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Normalises the input to 32bppArgb, optionally resamples it by ResizeScheme, stamps the
    ''' txtDPI resolution, and thresholds it to a new 1bpp bitmap. It reads form state (chkResize,
    ''' txtDPI) and ResizeScheme, so loadImage must have set ResizeScheme first. The input bitmap is
    ''' disposed before returning, so callers must use only the result.
    ''' </summary>
    Function ConvertToBitonal(ByVal original As Bitmap) As Bitmap
        Dim rImageOriginal As Bitmap = Nothing

        'convert to 32bppArgb
        If original.PixelFormat <> PixelFormat.Format32bppArgb Then
            ' The copy takes the source's resolution so that drawing it unscaled maps pixel for
            ' pixel instead of being stretched by a DPI difference.
            rImageOriginal = New Bitmap(original.Width, original.Height, PixelFormat.Format32bppArgb)
            rImageOriginal.SetResolution(original.HorizontalResolution, original.VerticalResolution)
            Using grPhoto As Graphics = Graphics.FromImage(rImageOriginal)
                grPhoto.DrawImageUnscaled(original, 0, 0)
            End Using
        Else
            ' This aliases the caller's bitmap, so the Dispose calls below then dispose the input
            ' too. When a converted copy is made instead, the input is disposed at the end.
            rImageOriginal = original
        End If

        If chkResize.Checked Then
            ' The size comes from the input's dimensions; at 1.5, a 1000 x 800 page gives a 1500 x
            ' 1200 canvas, and CInt rounds any fractional result.
            ResizeWidth = original.Width * ResizeScheme
            ResizeHeight = original.Height * ResizeScheme
            Dim bmpResized As Bitmap = New Bitmap(CInt(ResizeWidth), CInt(ResizeHeight))
            Using grPhoto As Graphics = Graphics.FromImage(bmpResized)
                grPhoto.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                grPhoto.DrawImage(rImageOriginal, 0, 0, CInt(rImageOriginal.Width * ResizeScheme), CInt(rImageOriginal.Height * ResizeScheme))
                grPhoto.Dispose()
                System.GC.Collect()
                ' The 32bpp intermediate, or the aliased input, is disposed once it has been drawn
                ' onto the resized canvas.
                rImageOriginal.Dispose()
                rImageOriginal = Nothing
            End Using
            Dim stream As New MemoryStream()
            ' The resized page is re-decoded from an in-memory BMP. Whatever pixel format that
            ' yields, the LockBits below asks for 32bppArgb, so the pixels are converted to that
            ' layout when locked.
            bmpResized.Save(stream, ImageFormat.Bmp)
            rImageOriginal = Image.FromStream(stream)
            stream.Dispose()
            System.GC.Collect()
            While bmpResized IsNot Nothing
                bmpResized.Dispose()
                bmpResized = Nothing
            End While
        End If

        ' Only the resolution metadata changes here; the pixel count is untouched. CInt relies on
        ' txtDPI holding digits, which its key and focus handlers enforce.
        rImageOriginal.SetResolution(CInt(txtDPI.Text), CInt(txtDPI.Text))
        ' The pixels are copied out to a managed array and unlocked at once; rows are Stride bytes
        ' apart, which can exceed width times 4.
        Dim rOriginalBounds As Drawing.Imaging.BitmapData = rImageOriginal.LockBits(New Rectangle(0, 0, rImageOriginal.Width, rImageOriginal.Height), ImageLockMode.[ReadOnly], PixelFormat.Format32bppArgb)
        Dim intNumBytes As Integer = rOriginalBounds.Stride * rOriginalBounds.Height
        Dim aryImage(intNumBytes - 1) As Byte
        Marshal.Copy(rOriginalBounds.Scan0, aryImage, 0, intNumBytes)
        rImageOriginal.UnlockBits(rOriginalBounds)

        'convert to 1bppImage
        Dim rImageResult As New Bitmap(rImageOriginal.Width, rImageOriginal.Height, PixelFormat.Format1bppIndexed)

        Dim rResultBounds As Drawing.Imaging.BitmapData = rImageResult.LockBits(New Rectangle(0, 0, rImageResult.Width, rImageResult.Height), ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed)
        rImageResult.SetResolution(CInt(txtDPI.Text), CInt(txtDPI.Text))
        ' A 1bpp row holds one bit per pixel padded to a 4-byte multiple; for example, width 1700
        ' needs 213 bytes and gets a stride of 216.
        intNumBytes = rResultBounds.Stride * rResultBounds.Height
        Dim aryResultScan0(intNumBytes - 1) As Byte

        'Additions to compute luminance
        Dim intIndexResult As Integer = 0
        Dim intIndexOriginal As Integer = 0
        Dim sum As Integer = 0
        Dim intI As Byte = 0
        Dim byteMask As Integer = 128
        Dim intHeight As Integer = rImageOriginal.Height
        Dim intWidth As Integer = rImageOriginal.Width
        Dim bwThreshold As Integer = 500

        For intY As Integer = 0 To intHeight - 1
            ' Each row's start is found from its stride rather than from the width, which skips
            ' any padding at the end of the previous row.
            intIndexOriginal = intY * rOriginalBounds.Stride
            intIndexResult = intY * rResultBounds.Stride
            ' The bit accumulator and mask restart on every row, so a byte never mixes pixels from
            ' two rows.
            intI = 0
            byteMask = 128
            For intX As Integer = 0 To intWidth - 1
                ' Each pixel is four bytes: blue, green, red, alpha. The bytes at offsets 0 to 2
                ' are added, giving 0 to 765, and a sum above 500 sets the bit. For example,
                ' 200 + 200 + 120 = 520 sets it, and 180 + 160 + 150 = 490 leaves it clear.
                sum = Convert.ToInt32(aryImage(intIndexOriginal)) + Convert.ToInt32(aryImage(intIndexOriginal + 1)) + Convert.ToInt32(aryImage(intIndexOriginal + 2))
                If sum > bwThreshold Then
                    intI = intI + Convert.ToByte(byteMask)
                End If

                ' The mask walks 128, 64, ... 1, so after the eighth pixel the finished byte is
                ' stored and the next one begins.
                If byteMask = 1 Then
                    aryResultScan0(intIndexResult) = intI
                    intIndexResult += 1
                    intI = 0
                    byteMask = 128
                Else
                    byteMask >>= 1
                End If
                intIndexOriginal += 4

            Next
            ' Stores a partly filled last byte; for width 1700 that is 212 full bytes plus 4
            ' pixels in the high bits of byte 212, with the unused low bits left 0.
            If byteMask <> 128 Then
                aryResultScan0(intIndexResult) = intI
            End If

        Next

        ' The whole buffer, padding included, is copied back so every row lands at its stride
        ' offset.
        Marshal.Copy(aryResultScan0, 0, rResultBounds.Scan0, intNumBytes)
        rImageResult.UnlockBits(rResultBounds)
        GC.Collect()
        While rImageOriginal IsNot Nothing
            rImageOriginal.Dispose()
            rImageOriginal = Nothing
        End While
        original.Dispose()
        Return rImageResult
    End Function
    ''' <summary>
    ''' Scales the input to a fixed 600 x 600 bitmap, ignoring its aspect ratio, and returns that
    ''' new bitmap with the default 32bpp format; the input is not disposed here.
    ''' </summary>
    Public Function setResolution(ByVal original As Bitmap) As Bitmap
        Dim rImageOriginal As Bitmap = Nothing
        'convert to 32bppArgb
        If original.PixelFormat <> PixelFormat.Format32bppArgb Then
            rImageOriginal = New Bitmap(original.Width, original.Height, PixelFormat.Format32bppArgb)
            rImageOriginal.SetResolution(original.HorizontalResolution, original.VerticalResolution)
            Using grPhoto As Graphics = Graphics.FromImage(rImageOriginal)
                grPhoto.DrawImageUnscaled(original, 0, 0)
            End Using
        Else
            rImageOriginal = original
        End If
        Dim finalWidth As Integer = 600
        Dim finalHeight As Integer = 600
        Dim bmp As New Bitmap(finalWidth, finalHeight)
        Dim g As Graphics
        g = Graphics.FromImage(bmp)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(rImageOriginal, New Rectangle(0, 0, finalWidth, _
         finalHeight), New Rectangle(0, 0, rImageOriginal.Width, _
         rImageOriginal.Height), GraphicsUnit.Pixel)
        g.Dispose()
        Return bmp
    End Function
    ''' <summary>
    ''' Opens the target for read and write, counts its pages, and converts the new images to 1bpp.
    ''' The old pages and the new ones are then written to ixretoTemp.tif, a path relative to the
    ''' current directory, which File.Replace swaps over the target while keeping the old file as
    ''' Backup.tif. A Nothing array throws, and any error is rethrown with a suffix on its message.
    ''' </summary>
    Function saveToExistingFile(ByVal fileName As String, ByVal bmp() As Image, ByVal type As String) As Boolean
        Dim Result As System.IO.FileStream = Nothing
        Try
            Dim originalFile As Image = Nothing
            Result = System.IO.File.Open(fileName, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite)
            originalFile = Image.FromStream(Result)
            ' More than one page goes through the helper that copies each existing page, and
            ' exactly one page goes through the single-page helper.
            Dim pageNumber As Integer = getPageNumber(originalFile)
            If Not bmp Is Nothing Then

                For i As Integer = 0 To bmp.Length - 1
                    If bmp(i) Is Nothing Then
                        Continue For
                    End If
                    bmp(i) = ConvertToBitonal(bmp(i))
                Next
                If pageNumber > 1 Then
                    saveImageExistingMultiplePage(bmp, originalFile, type, pageNumber, "ixretoTemp.tif")
                ElseIf pageNumber = 1 Then
                    saveImageExistingSinglePage(bmp, originalFile, type, "ixretoTemp.tif")
                End If

            Else
                Throw New Exception("Please give existing File and newly scanned image")
            End If
            ' The target stream must be closed before File.Replace, since the open handle would
            ' otherwise keep the file locked.
            Result.Flush()
            Result.Close()
            File.Replace("ixretoTemp.tif", fileName, "Backup.tif", True)
            Return True
        Catch ex As Exception
            If Result IsNot Nothing Then Result.Close()
            Throw New Exception(ex.Message + "  Error in saving as multipage ")
        End Try
    End Function
    ''' <summary>
    ''' Writes the one existing page, converted to 1bpp, as the first frame, then appends each new
    ''' image and flushes. The new images are expected to be 1bpp already, which saveToExistingFile
    ''' ensures before calling.
    ''' </summary>
    Private Sub saveImageExistingSinglePage(ByVal bmp() As Image, ByVal originalFile As Image, ByVal type As String, ByVal location As String)
        Try
            Dim encoderInfo As ImageCodecInfo = getCodecForstring(type)
            Dim encoderParams As New EncoderParameters(2)
            Dim encoderPrm As EncoderParameter = Nothing
            Dim encoderCompression As Encoder
            Dim encoderSave As Encoder
            encoderSave = Encoder.SaveFlag
            encoderCompression = Encoder.Compression
            encoderPrm = New EncoderParameter(encoderSave, EncoderValue.MultiFrame)
            encoderParams.Param(0) = New EncoderParameter(encoderCompression, EncoderValue.CompressionCCITT4)
            encoderParams.Param(1) = encoderPrm
            ' ConvertToBitonal disposes the image it receives, so originalFile is rebound to the
            ' converted bitmap, and that bitmap is what opens and owns the output file.
            originalFile = ConvertToBitonal(DirectCast(originalFile, Bitmap))
            originalFile.Save(location, encoderInfo, encoderParams)

            For i As Integer = 0 To bmp.Length - 1

                encoderPrm = New EncoderParameter(encoderSave, EncoderValue.FrameDimensionPage)
                encoderParams.Param(0) = New EncoderParameter(encoderCompression, EncoderValue.CompressionCCITT4)
                encoderParams.Param(1) = encoderPrm
                originalFile.SaveAdd(bmp(i), encoderParams)
            Next
            encoderPrm = New EncoderParameter(encoderSave, EncoderValue.Flush)
            encoderParams.Param(0) = encoderPrm
            originalFile.SaveAdd(encoderParams)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds every existing page as 1bpp into location, then appends the new images and flushes;
    ''' for example, a 3-page file plus 2 new images gives a 5-page output.
    ''' </summary>
    Private Sub saveImageExistingMultiplePage(ByVal bmp() As Image, ByVal originalFile As Image, ByVal type As String, ByVal PageNumber As Integer, ByVal location As String)
        Try
            Dim encoderInfo As ImageCodecInfo = getCodecForstring(type)
            Dim encoderParams As New EncoderParameters(2)
            Dim encoderPrmPageSelection As EncoderParameter
            Dim encoderPrmCompression As EncoderParameter
            Dim encoderSave As Encoder
            Dim encoderCompression As Encoder

            'if multipage
            'get associated encoder parameter for pagination
            'set up encoder parameter and add to encoder paramaters object
            encoderSave = Encoder.SaveFlag
            encoderCompression = Encoder.Compression
            ' A copy of the selected frame is taken because ConvertToBitonal disposes its input,
            ' while originalFile must stay alive so later frames can still be selected.
            originalFile.SelectActiveFrame(FrameDimension.Page, 0)
            Dim newphoto As Bitmap
            newphoto = New Bitmap(originalFile)
            newphoto = ConvertToBitonal(newphoto)
            encoderPrmPageSelection = New EncoderParameter(encoderSave, EncoderValue.MultiFrame)
            encoderPrmCompression = New EncoderParameter(encoderCompression, EncoderValue.CompressionCCITT4)
            encoderParams.Param(0) = encoderPrmCompression
            encoderParams.Param(1) = encoderPrmPageSelection
            newphoto.Save(location, encoderInfo, encoderParams)
            For j As Integer = 1 To PageNumber - 1

                encoderPrmPageSelection = New EncoderParameter(encoderSave, EncoderValue.FrameDimensionPage)
                encoderPrmCompression = New EncoderParameter(encoderCompression, EncoderValue.CompressionCCITT4)
                encoderParams.Param(0) = encoderPrmCompression
                encoderParams.Param(1) = encoderPrmPageSelection
                ' SelectActiveFrame decides which page the following New Bitmap copies.
                originalFile.SelectActiveFrame(FrameDimension.Page, j)
                Dim tmpPhoto As New Bitmap(originalFile)
                tmpPhoto = ConvertToBitonal(tmpPhoto)
                newphoto.SaveAdd(tmpPhoto, encoderParams)
            Next
            For i As Integer = 0 To bmp.Length - 1

                encoderPrmPageSelection = New EncoderParameter(encoderSave, EncoderValue.FrameDimensionPage)
                encoderPrmCompression = New EncoderParameter(encoderCompression, EncoderValue.CompressionCCITT4)
                encoderParams.Param(0) = encoderPrmCompression
                encoderParams.Param(1) = encoderPrmPageSelection
                newphoto.SaveAdd(bmp(i), encoderParams)
            Next
            encoderPrmPageSelection = New EncoderParameter(encoderSave, EncoderValue.Flush)
            encoderParams.Param(0) = encoderPrmPageSelection
            newphoto.SaveAdd(encoderParams)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Counts the frames along the first frame dimension the image lists, which for a TIFF is its
    ''' pages.
    ''' </summary>
    Private Function getPageNumber(ByVal img As Image) As Integer

        Dim objGuid As Guid = img.FrameDimensionsList(0)
        Dim objDimension As FrameDimension = New FrameDimension(objGuid)
        Dim intTotal As Integer = img.GetFrameCount(objDimension)
        Return intTotal
    End Function
    ''' <summary>
    ''' Decodes every frame into a standalone image so the source file can be released before it is
    ''' overwritten. It also sets totFrame, iScannedImagesIndex and ResizeScheme; the parameter
    ''' shadows the strFilePath field.
    ''' </summary>
    Private Sub loadImage(ByVal strFilePath As String)

        ifSaved = False
        ' Load the TIFF image and get the frame count
        objImage = Image.FromFile(strFilePath)

        Dim objGuid As Guid = objImage.FrameDimensionsList(0)
        Dim objDimension As FrameDimension = New FrameDimension(objGuid)
        iScannedImagesIndex = 0
        totFrame = objImage.GetFrameCount(objDimension)
        iScannedImagesIndex = totFrame
        ' For example, a target of 300 over an original of 200 gives 1.5; the division is floating
        ' point, so the fraction is kept.
        ResizeScheme = CInt(txtDPI.Text) / CInt(originalResolution)
        Dim i As Integer = 0
        ' The array is resized to exactly one slot per frame, discarding whatever the previous
        ' file left in it.
        ReDim scannedImages(totFrame - 1)
        For i = 0 To totFrame - 1
            objImage.SelectActiveFrame(objDimension, i)
            Dim stream As New MemoryStream()
            ' Saving as BMP writes only the active frame, so each memory stream holds one page
            ' that decodes as a single-frame image.
            objImage.Save(stream, ImageFormat.Bmp)
            scannedImages(i) = Image.FromStream(stream)
            stream.Dispose()
        Next i
        System.GC.Collect()

        ' Disposing the multi-frame image releases the file lock that Image.FromFile holds, which
        ' lets the later save overwrite the same path.
        While objImage IsNot Nothing

            objImage.Dispose()
            objImage = Nothing

        End While
    End Sub
    ''' <summary>
    ''' Returns the application's base directory by assigning to the function name.
    ''' </summary>
    Function App_Path() As String
        'A function to get the Application path.
        App_Path = AppDomain.CurrentDomain.BaseDirectory
    End Function
    ''' <summary>
    ''' The dialog result is not inspected; after a cancel, SelectedPath stays as it was, and if it
    ''' does not name an existing folder, ListFolder adds nothing.
    ''' </summary>
    Private Sub BtnFolderMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFolderMerge.Click
        FolderBrowserDialog1.ShowDialog()
        Try
            BtnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            btnConvertDPI.Enabled = False
            BtnFileSelect.Enabled = False
            BtnFolderMerge.Enabled = False
            LstFiles.Enabled = False
            ListFolder(FolderBrowserDialog1.SelectedPath)
            BtnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            btnConvertDPI.Enabled = True
            BtnFileSelect.Enabled = True
            BtnFolderMerge.Enabled = True
            LstFiles.Enabled = True
            Label2.Visible = True
            ' The count label is rebuilt from the list, since ListFolder adds items without
            ' touching it.
            lbl_NoOfFiles.Text = LstFiles.Items.Count
            lbl_NoOfFiles.Visible = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Error")
            lblMessage.Text = ""
            Application.DoEvents()
            BtnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            btnConvertDPI.Enabled = True
            BtnFileSelect.Enabled = True
            BtnFolderMerge.Enabled = True
            LstFiles.Enabled = True
            Label2.Visible = True
            lbl_NoOfFiles.Text = LstFiles.Items.Count
            lbl_NoOfFiles.Visible = True
        End Try

    End Sub
    ''' <summary>
    ''' Adds the .tif files of the folder, then recurses into each subfolder depth first, so a
    ''' folder's own files are listed before those of its subfolders. The progress bar is reset per
    ''' folder.
    ''' </summary>
    Private Sub ListFolder(ByVal iStrMyFolder As String)
        If Directory.Exists(iStrMyFolder) = True Then
            Dim strFiles As String() = Directory.GetFiles(iStrMyFolder, "*.tif")
            If strFiles.Length > 0 Then
                With ProgressBar1
                    ' The maximum is count - 1 and the guard below skips the last increment, so
                    ' Value never passes Maximum; for 5 files it climbs to 4.
                    .Maximum = (strFiles.Length - 1)
                    .Minimum = 0
                    .Value = 0
                End With
                lblMessage.Text = "Import file, Please wait...."
                Application.DoEvents()
                Dim iVal = 0
                For iVal = 0 To strFiles.Length - 1
                    LstFiles.Items.Add(strFiles(iVal))
                    If iVal < strFiles.Length - 1 Then
                        ProgressBar1.Value += 1
                    End If
                    Application.DoEvents()
                Next
                With ProgressBar1
                    .Maximum = 100
                    .Minimum = 0
                    .Value = 0
                End With
                lblMessage.Text = ""
                Application.DoEvents()
            End If
            For Each foundFolder As String In Directory.GetDirectories(iStrMyFolder)
                ListFolder(foundFolder)
            Next

        End If
    End Sub


    Private Sub BtnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemove.Click
        ' The label text is compared and decremented through implicit numeric conversion, keeping
        ' it equal to the list count after a removal.
        If lbl_NoOfFiles.Text > 0 AndAlso LstFiles.SelectedItem IsNot Nothing Then
            LstFiles.Items.Remove(LstFiles.SelectedItem)
            lbl_NoOfFiles.Text = lbl_NoOfFiles.Text - 1
        End If
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        LstFiles.Items.Clear()
        lbl_NoOfFiles.Text = 0
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only shows a save dialog; the chosen name is not read here.
        SaveFileDialog1.Filter = "Tif files(*.tif;*.tiff)|*.tif"
        SaveFileDialog1.ShowDialog()
    End Sub

    Private Sub frmTIFFDPIConvertor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The second button, No, is the default; on Yes, End stops the whole application at once
        ' rather than just letting this form close.
        If MsgBox("Are you sure to exit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + vbDefaultButton2, Me.Text) = MsgBoxResult.No Then
            e.Cancel = True
        Else
            End
        End If
    End Sub
    ''' <summary>
    ''' KeyAscii is ByRef, so replacing it with ChrW(0) cancels the keystroke in the caller's
    ''' KeyPressEventArgs. Characters with codes up to 26, such as backspace (8), pass, digits pass,
    ''' and any other character, "." included, is replaced; for example, "7" stays and "a" becomes
    ''' ChrW(0).
    ''' </summary>
    Public Shared Sub fnKeyPressNumberOnly(ByRef KeyAscii As Char, ByVal iStrText As String)
        Dim striString As String = "0123456789"

        If CStr(KeyAscii) = "." Then
            If InStr(1, iStrText, ".") > 0 Then KeyAscii = ChrW(0)
        End If
        If Asc(KeyAscii) > 26 Then
            If InStr(striString, CStr(KeyAscii)) = 0 Then KeyAscii = ChrW(0)
        End If
    End Sub
    ''' <summary>
    ''' Returns the MsgBox result as a string, with the second button, No, as the default.
    ''' </summary>
    Public Shared Function MsgDuplicateConfirm(ByVal frm As Form) As String
        Return MsgBox("Please backup the file before conversion process." &
                        vbCr & "System will overwrite existing file." & vbCr & "Confirm to Process?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + vbDefaultButton2, frm.Text)

    End Function

    Private Sub txtDPI_KeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles txtDPI.KeyPress
        fnKeyPressNumberOnly(e.KeyChar, txtDPI.Text)
    End Sub

    Private Sub txtDPI_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDPI.LostFocus
        ' An empty box falls back to 600; the CInt round trip then normalises the digits, so
        ' "0300" becomes "300".
        If txtDPI.Text = "" Then
            txtDPI.Text = 600
        End If
        txtDPI.Text = CInt(txtDPI.Text)
    End Sub

End Class
