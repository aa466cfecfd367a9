''' <summary>
''' One test a job of the window, run through the form as the program shows it: its own buttons,
''' its own file dialogs and what tbxMessage logs. The bitmaps are made here.
''' </summary>
Public Class Image_DemoTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test, so every test gets its own form and
    ''' temp folder, and Dispose removes both afterwards.
    ''' </summary>
    Dim m_Form As New Image_Demo()
    ''' <summary>
    ''' A random name under the temp path keeps the bitmaps of separate runs apart, and Dispose
    ''' deletes the folder with all its files.
    ''' </summary>
    Dim m_szFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(m_szFolder)
        m_Form.Show()
        ' Showing the form raises its Load event, and pumping the queued messages lets it paint
        ' before a test clicks anything or reads the screen.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Close()
        m_Form.Dispose()
        Directory.Delete(m_szFolder, True)
    End Sub

    Private Function Find(Of T As Control)(ByVal Name As String) As T
        ' The search goes into nested containers and takes the first hit, so a wrong name throws
        ' on the index and fails the test.
        Return CType(m_Form.Controls.Find(Name, True)(0), T)
    End Function

    Private Function Log() As String
        ' Tests compare only the end of this log, after TrimEnd drops the trailing newline, so
        ' each checks the last line its action wrote.
        Return Find(Of TextBox)("tbxMessage").Text
    End Function

    ''' <summary>
    ''' Writes a gray bitmap of ridges that run one way, or across them when Across is set.
    ''' </summary>
    Private Function Ridges(ByVal Name As String, ByVal Across As Boolean) As String
        Dim szFilename As String = Path.Combine(m_szFolder, Name)
        Using Picture As New Bitmap(240, 260, PixelFormat.Format24bppRgb)
            For y As Integer = 0 To Picture.Height - 1
                For x As Integer = 0 To Picture.Width - 1
                    ' The sine of (x+y)/3 makes stripes whose gradient runs along (1,1), so gx
                    ' equals gy and Extract gives each block 45 degrees. With x-y, gx is -gy and
                    ' the angle is (-45+180) Mod 180 = 135. The values reach 0, so there are near
                    ' black pixels for Drawn to find. The contrast is about 90, above the 64 that
                    ' caps it, so with every block holding ridges the quality is 100.
                    Dim v As Integer = CInt(127.5 + 127.5 * Math.Sin(If(Across, x - y, x + y) / 3.0))
                    Picture.SetPixel(x, y, Color.FromArgb(v, v, v))
                Next
            Next
            ' The content is BMP whatever the name, so ridges.png differs from ridges.bmp only in
            ' its extension.
            Picture.Save(szFilename, ImageFormat.Bmp)
        End Using
        Return szFilename
    End Function

    Private Shared Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim Found As New List(Of Control)
        For Each Child As Control In Parent.Controls
            Found.Add(Child)
            ' Recursion collects every descendant, so controls inside the dialog's nested
            ' containers are found too.
            Found.AddRange(AllControls(Child))
        Next
        Return Found
    End Function

    ''' <summary>
    ''' Clicks a button that opens an OpenFileDialog, then answers the dialog from a timer that
    ''' ticks in its modal loop: with the file, or with Cancel when the file is Nothing.
    ''' </summary>
    Private Sub ClickAndChoose(ByVal ButtonName As String, ByVal szFilename As String)
        ' A Forms timer ticks on the UI thread, and the modal loop keeps pumping messages, so the
        ' handler runs while PerformClick below is still blocked.
        Dim Ticker As New Timer()
        Ticker.Interval = 100
        AddHandler Ticker.Tick,
            Sub()
                Dim Dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Open")
                If Dialog Is Nothing Then
                    Exit Sub
                End If
                ' Stopping before answering keeps a later tick from answering the dialog twice.
                Ticker.Stop()
                Dim Controls As List(Of Control) = AllControls(Dialog)
                If szFilename IsNot Nothing Then
                    Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = szFilename
                End If
                ' Clicking closes the dialog, which ends the modal loop and lets the button click
                ' return.
                Controls.OfType(Of Button)().First(Function(b) b.Text = If(szFilename Is Nothing, "Cancel", "Open")).PerformClick()
            End Sub
        Ticker.Start()
        Find(Of Button)(ButtonName).PerformClick()
        ' The timer is only disposed after the click returns, and by then the dialog has been
        ' answered.
        Ticker.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the picture box back from the screen: the ridges hold near black pixels, which an
    ''' empty box has not.
    ''' </summary>
    Private Function Drawn(ByVal BoxName As String) As Boolean
        Dim Box As PictureBox = Find(Of PictureBox)(BoxName)
        ' CopyFromScreen takes screen points, so the box must be visible and uncovered for the
        ' shot to show its content.
        Dim Area As Rectangle = Box.RectangleToScreen(Box.ClientRectangle)
        Using Shot As New Bitmap(Area.Width, Area.Height)
            Using g As Graphics = Graphics.FromImage(Shot)
                g.CopyFromScreen(Area.Location, Point.Empty, Area.Size)
            End Using
            ' Only every second pixel in each direction is tested, because a dark band spans
            ' several pixels and is still sampled.
            For y As Integer = 0 To Shot.Height - 1 Step 2
                For x As Integer = 0 To Shot.Width - 1 Step 2
                    If Shot.GetPixel(x, y).GetBrightness() < 0.1 Then
                        Return True
                    End If
                Next
            Next
        End Using
        Return False
    End Function

    <Fact>
    Public Sub Start_SelectsGeneralModeAndSupremaTemplates()
        Assert.Equal("GENERAL*", Find(Of ComboBox)("cbMode").Text)
        Assert.Equal("suprema", Find(Of ComboBox)("cbTemplateType").Text)
    End Sub

    <Fact>
    Public Sub Image1Load_DrawsBitmap_AndLogsCancelAndBadFiles()
        ClickAndChoose("Button1", Nothing)
        Assert.EndsWith("Image file selection is cancelled by user", Log().TrimEnd())

        Dim szNotBitmap As String = Path.Combine(m_szFolder, "text.bmp")
        ' The Bitmap constructor throws on this text, and LoadImageFromBMPFile turns the exception
        ' into UFE_ERR_IMAGE_FILE.
        File.WriteAllText(szNotBitmap, "no pixels here")
        ClickAndChoose("Button1", szNotBitmap)
        Assert.EndsWith("UFExtractor LoadImageFromBMPFile: The file is missing or is not a bitmap image", Log().TrimEnd())
        Assert.False(Drawn("PictureBox1"))

        ClickAndChoose("Button1", Ridges("ridges.bmp", False))
        Assert.EndsWith("UFExtractor LoadImageFromBMPFile: OK", Log().TrimEnd())
        Assert.True(Drawn("PictureBox1"))
    End Sub

    <Fact>
    Public Sub Image2Load_DrawsBitmap()
        ClickAndChoose("Button6", Ridges("RIDGES.BMP", False))
        Assert.EndsWith("UFExtractor LoadImageFromBMPFile: OK", Log().TrimEnd())
        Assert.True(Drawn("PictureBox3"))
    End Sub

    <Fact>
    Public Sub Image1Extract_NeedsALoadedBmpOrWsq_ThenReportsQuality()
        Find(Of Button)("Button3").PerformClick()
        Assert.EndsWith("error! image file is empty", Log().TrimEnd())

        ClickAndChoose("Button1", Ridges("ridges.png", False))
        Find(Of Button)("Button3").PerformClick()
        Assert.EndsWith("error! image file is neither .bmp nor .wsq", Log().TrimEnd())

        ' An upper-case extension is accepted the same as a lower-case one.
        ClickAndChoose("Button1", Ridges("RIDGES.BMP", False))
        Assert.True(Drawn("PictureBox1"))
        Find(Of Button)("Button3").PerformClick()
        Assert.Matches("Template extraction is succeeded. Enroll Quality: [1-9][0-9]*$", Log().TrimEnd())
    End Sub

    <Fact>
    Public Sub Image2Extract_ReportsQuality()
        ClickAndChoose("Button6", Ridges("ridges.bmp", False))
        Find(Of Button)("Button5").PerformClick()
        Assert.Matches("Template extraction is succeeded. Enroll Quality: [1-9][0-9]*$", Log().TrimEnd())
    End Sub

    <Fact>
    Public Sub ExtractFromAnImage_ReportsQuality()
        ClickAndChoose("btnExtract", Ridges("ridges.bmp", False))
        Assert.Matches("Template extraction is succeeded. Enroll Quality: [1-9][0-9]*$", Log().TrimEnd())
    End Sub

    <Fact>
    Public Sub Match_SameImageSucceeds_DifferentImagesFail()
        Dim szRidges As String = Ridges("ridges.bmp", False)
        ClickAndChoose("Button1", szRidges)
        ClickAndChoose("Button6", szRidges)
        Find(Of Button)("btnMatch").PerformClick()
        ' The same file gives identical templates, so every block agrees and the ratio is 1.
        Assert.EndsWith("Verification succeed", Log().TrimEnd())

        ' The angles are 45 against 135, which differ by 90 and exceed the 15 degree tolerance.
        ' Agreed stays 0, so the match fails at any non-negative SecurityLevel.
        ClickAndChoose("Button6", Ridges("across.bmp", True))
        Find(Of Button)("btnMatch").PerformClick()
        Assert.EndsWith("Verification failed", Log().TrimEnd())
    End Sub

    <Fact>
    Public Sub Match_WithAnsiTemplates_GivesMatcherTheExtractorsType()
        Dim szRidges As String = Ridges("ridges.bmp", False)
        ClickAndChoose("Button1", szRidges)
        ClickAndChoose("Button6", szRidges)
        ' CheckTemplate compares the type bytes with the matcher's nTemplateType, so success here
        ' means both sides were given the type chosen here.
        Find(Of ComboBox)("cbTemplateType").SelectedIndex = 2
        Find(Of Button)("btnMatch").PerformClick()
        Assert.EndsWith("Verification succeed", Log().TrimEnd())
    End Sub

    <Fact>
    Public Sub Repaint_DrawsLoadedImagesAgain()
        ClickAndChoose("Button1", Ridges("RIDGES.BMP", False))
        ClickAndChoose("Button6", Ridges("across.bmp", True))
        Find(Of PictureBox)("PictureBox1").Refresh()
        Find(Of PictureBox)("PictureBox3").Refresh()
        Assert.False(Drawn("PictureBox1"))
        ' Refreshing only the boxes leaves them without the images, so the images are painted from
        ' the form's own repaint.
        Assert.False(Drawn("PictureBox3"))

        m_Form.Invalidate(False)
        ' Invalidate(False) leaves the children out, and Update paints at once, before the screen
        ' is read.
        m_Form.Update()
        Assert.True(Drawn("PictureBox1"))
        Assert.True(Drawn("PictureBox3"))
    End Sub
End Class
