' Lets the user pick two .bmp or .wsq image files, shows them in two picture boxes, extracts a
' template from either one, and verifies the two templates against each other. Button1 and Button6
' choose the first and second file and store their paths in m_szFilename1 and m_szFilename2. The
' form's Paint handler, Button3, Button5 and btnMatch all read those stored paths back, so a path
' must be chosen before they have an image to work on. Every extracting handler first copies the
' mode and template-type combo selections onto the shared g_Extractor and then calls
' ExtractTemplate, which loads the file, extracts the template and logs the outcome. btnMatch also
' configures the shared g_Matcher and passes both extracted templates and their sizes to Verify,
' and all results and errors go to tbxMessage.
Imports Suprema

Partial Public Class Image_Demo

    ''' <summary>
    ''' Receives the text for a failed status code from GetErrorString; every handler shares it and
    ''' it is overwritten on each error.
    ''' </summary>
    Dim m_strError As String
    ''' <summary>
    ''' Path chosen by Button1 for the first image; it is Nothing until then, which VB string "="
    ''' and "&lt;&gt;" treat as equal to "", so Paint skips it and ExtractTemplate reports an empty
    ''' name.
    ''' </summary>
    Dim m_szFilename1 As String
    ''' <summary>
    ''' Path chosen by Button6 for the second image, with the same Nothing handling; it is drawn
    ''' into PictureBox3.
    ''' </summary>
    Dim m_szFilename2 As String

    ''' <summary>
    ''' Used both as the extractor's TemplateSize and as the upper bound of each template array; VB
    ''' array bounds are inclusive, so Dim Template(MAX_TEMPLATE_SIZE) gives 385 bytes, indexes 0 to
    ''' 384.
    ''' </summary>
    Const MAX_TEMPLATE_SIZE As Integer = 384
    Const MAX_IMAGE_WIDTH As Integer = 640
    Const MAX_IMAGE_HEIGHT As Integer = 640

    ''' <summary>
    ''' Created once in the Load handler and reused by every click, so settings applied by one
    ''' handler stay set until the next handler overwrites them.
    ''' </summary>
    Dim g_Extractor As UFExtractor = Nothing
    ''' <summary>
    ''' Created in the Load handler like g_Extractor; only btnMatch configures and uses it.
    ''' </summary>
    Dim g_Matcher As UFMatcher = Nothing

    ''' <summary>
    ''' Runs before the form is shown, so both engine objects exist by the time any click handler
    ''' uses them.
    ''' </summary>
    Private Sub Image_Demo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Index 6 selects UFE_MODE_GENERAL in each handler's mode chain, so that is the default
        ' mode.
        cbMode.SelectedIndex = 6

        ' Index 0 maps to template type 2001 in every handler.
        cbTemplateType.SelectedIndex = 0

        g_Extractor = New UFExtractor()
        g_Matcher = New UFMatcher()
    End Sub

    ''' <summary>
    ''' Loads a .bmp or .wsq file and extracts one template with the extractor's current settings.
    ''' TemplateSize is reset to 0 first. Quality is written only on success. Returns False after
    ''' logging when the name is empty or neither .bmp nor .wsq, loading fails or extraction fails.
    ''' </summary>
    Public Function ExtractTemplate(ByRef Extractor As UFExtractor, ByRef Template() As Byte, ByRef TemplateSize As Integer, ByRef szFilename As String, ByRef Quality As Integer) As Boolean

        Dim Image As Byte() = Nothing
        Dim Width As Integer
        Dim Bpp As Integer
        Dim Enroll_Quality As Integer
        Dim result As UFE_STATUS

        ' Reset first so the caller sees 0 on every early return rather than a size left over from
        ' an earlier call.
        TemplateSize = 0
        ' An unset stored path is Nothing, which equals "" here, so it is reported as empty too.
        If szFilename = "" Then
            tbxMessage.AppendText("error! image file is empty" + vbCrLf)
            Return False
        End If

        ' The extension matches in any case, which the dialog filter allows. LastIndexOf only needs
        ' ".bmp" somewhere after the first character.
        If szFilename.LastIndexOf(".bmp", StringComparison.OrdinalIgnoreCase) > 0 Then
            result = UFExtractor.LoadImageFromBMPFile(szFilename, Image, Width, Bpp)
        ElseIf szFilename.LastIndexOf(".wsq", StringComparison.OrdinalIgnoreCase) > 0 Then
            ' A name containing both extensions is tested for ".bmp" first and is therefore loaded
            ' as a bitmap.
            result = UFExtractor.LoadImageFromWSQFile(szFilename, Image, Width, Bpp)
        Else
            tbxMessage.AppendText("error! image file is neither .bmp nor .wsq" + vbCrLf)
            Return False
        End If

        ' result holds the status of whichever loader ran; both failures share one log label, so
        ' the message does not say which format was tried.
        If result = UFE_STATUS.UFE_OK Then
            tbxMessage.AppendText("UFExtractor LoadImageFromFile: OK" + vbCrLf)
        Else
            UFExtractor.GetErrorString(result, m_strError)
            tbxMessage.AppendText("UFExtractor LoadImageFromFile: " & m_strError + vbCrLf)
            Return False
        End If

        'extract
        result = Extractor.Extract(Image, Width, Bpp, 500, Template, TemplateSize, Enroll_Quality)

        ' Extract fills Template and writes TemplateSize; the quality goes through a local so that
        ' Quality keeps the caller's value when extraction fails.
        If result = UFE_STATUS.UFE_OK Then
            Quality = Enroll_Quality
            tbxMessage.AppendText("UFE_Extract: OK" + vbCrLf)
        Else
            UFExtractor.GetErrorString(result, m_strError)
            tbxMessage.AppendText("UFExtractor Extract: " & m_strError + vbCrLf)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick a bitmap and extracts a template from it with the current combo settings,
    ''' reporting only the quality; the path is not stored in m_szFilename1 or m_szFilename2, so
    ''' neither Paint nor btnMatch sees this file.
    ''' </summary>
    Private Sub btnExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtract.Click

        ' 385 bytes, enough for the TemplateSize limit set below.
        Dim Template(MAX_TEMPLATE_SIZE) As Byte
        Dim Enroll_Quality As Integer

        Dim dlg As OpenFileDialog = New OpenFileDialog()
        ' Only .bmp is offered in this dialog, though ExtractTemplate also accepts .wsq.
        dlg.Filter = "Bitmap files (*.bmp)|*.bmp"
        dlg.DefaultExt = "bmp"
        Dim result As DialogResult

        result = dlg.ShowDialog()

        If result <> DialogResult.OK Then
            tbxMessage.AppendText("Image file selection is cancelled by user" + vbCrLf)
            Exit Sub
        End If

        ' These settings and the mode and type below are reapplied on every click because
        ' g_Extractor is shared and keeps whatever the last handler set.
        g_Extractor.DetectCore = False
        g_Extractor.TemplateSize = MAX_TEMPLATE_SIZE
        g_Extractor.UseSIF = False

        ' Indexes 0 through 8 each select one mode; any other index, such as -1 with nothing
        ' selected, leaves Mode as it was.
        If cbMode.SelectedIndex = 0 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR200
        ElseIf cbMode.SelectedIndex = 1 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300
        ElseIf cbMode.SelectedIndex = 2 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2
        ElseIf cbMode.SelectedIndex = 3 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2_Ver2
        ElseIf cbMode.SelectedIndex = 4 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR500
        ElseIf cbMode.SelectedIndex = 5 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR600
        ElseIf cbMode.SelectedIndex = 6 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_GENERAL
        ElseIf cbMode.SelectedIndex = 7 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR550
        ElseIf cbMode.SelectedIndex = 8 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR700
        End If

        ' Indexes 0, 1 and 2 give types 2001, 2002 and 2003; another index leaves the previous
        ' type in place.
        Select Case cbTemplateType.SelectedIndex
            Case 0
                g_Extractor.nTemplateType = 2001
            Case 1
                g_Extractor.nTemplateType = 2002
            Case 2
                g_Extractor.nTemplateType = 2003
        End Select

        'extract
        If (ExtractTemplate(g_Extractor, Template, Nothing, dlg.FileName, Enroll_Quality)) = True Then
            ' Passing Nothing for the ByRef size gives ExtractTemplate a temporary, so the
            ' template length is dropped and only the quality is shown.
            tbxMessage.AppendText("Template extraction is succeeded. Enroll Quality: " & Enroll_Quality & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Extracts templates from both stored paths with the same settings and verifies one against
    ''' the other, stopping at the first extraction or Verify failure, which is already logged by
    ''' then.
    ''' </summary>
    Private Sub btnMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMatch.Click

        ' Template1_size and Template2_size are filled by ExtractTemplate and passed to Verify,
        ' which tells it how many bytes of each buffer hold a template.
        Dim Template1(MAX_TEMPLATE_SIZE) As Byte
        Dim Template1_size As Integer
        Dim Enroll_Quality1 As Integer

        Dim Template2(MAX_TEMPLATE_SIZE) As Byte
        Dim Template2_size As Integer
        Dim Enroll_Quality2 As Integer

        Dim result As UFM_STATUS
        Dim matched As Boolean

        '--- Init settings of g_Extractor ---
        g_Extractor.DetectCore = False
        g_Extractor.TemplateSize = MAX_TEMPLATE_SIZE
        g_Extractor.UseSIF = False

        If cbMode.SelectedIndex = 0 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR200
        ElseIf cbMode.SelectedIndex = 1 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300
        ElseIf cbMode.SelectedIndex = 2 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2
        ElseIf cbMode.SelectedIndex = 3 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2_Ver2
        ElseIf cbMode.SelectedIndex = 4 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR500
        ElseIf cbMode.SelectedIndex = 5 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR600
        ElseIf cbMode.SelectedIndex = 6 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_GENERAL
        ElseIf cbMode.SelectedIndex = 7 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR550
        ElseIf cbMode.SelectedIndex = 8 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR700
        End If

        Select Case cbTemplateType.SelectedIndex
            Case 0
                g_Extractor.nTemplateType = 2001
            Case 1
                g_Extractor.nTemplateType = 2002
            Case 2
                g_Extractor.nTemplateType = 2003
        End Select

        '--- Init matcher settings ---
        If g_Matcher.InitResult = UFM_STATUS.UFM_OK Then
            tbxMessage.AppendText("UFMatcher Init: OK" + vbCrLf)
        Else
            ' InitResult is read from the g_Matcher created in the Load handler; this branch only
            ' logs it, and the handler continues either way.
            UFMatcher.GetErrorString(g_Matcher.InitResult, m_strError)
            tbxMessage.AppendText("UFMatcher Init: " & m_strError + vbCrLf)
        End If

        ' Set on every click, like the extractor settings, because g_Matcher is shared across
        ' clicks.
        g_Matcher.SecurityLevel = 4
        g_Matcher.UseSIF = False

        ' Uses the same index-to-value map as the extractor block above, so extractor and matcher
        ' work with the same template type.
        Select Case cbTemplateType.SelectedIndex
            Case 0
                g_Matcher.nTemplateType = 2001
            Case 1
                g_Matcher.nTemplateType = 2002
            Case 2
                g_Matcher.nTemplateType = 2003
        End Select

        'extract
        If ExtractTemplate(g_Extractor, Template1, Template1_size, m_szFilename1, Enroll_Quality1) = False Then
            Exit Sub
        End If
        ' Runs only after the first extraction succeeded; g_Extractor is not changed in between,
        ' so both templates come from the same mode and type.
        If ExtractTemplate(g_Extractor, Template2, Template2_size, m_szFilename2, Enroll_Quality2) = False Then
            Exit Sub
        End If

        'Match
        result = g_Matcher.Verify(Template1, Template1_size, Template2, Template2_size, matched)
        ' A non-OK status means there is no comparison result, and matched is not read in that
        ' case.
        If result <> UFM_STATUS.UFM_OK Then
            UFMatcher.GetErrorString(result, m_strError)
            tbxMessage.AppendText("UFMatcher Verify: " & m_strError + vbCrLf)
            Exit Sub
        End If

        ' Reached only after Verify returned UFM_OK, so matched holds its answer.
        If matched = True Then
            tbxMessage.AppendText("Verification succeed" + vbCrLf)
        Else
            tbxMessage.AppendText("Verification failed" + vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Picks the first image, stores its path, and draws it into PictureBox1; the path stays stored
    ''' even if loading then fails, so later handlers retry that same file.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Image1 As Byte() = Nothing
        Dim Bpp As Integer
        Dim Width As Integer
        Dim result As UFE_STATUS

        Dim dlg As OpenFileDialog = New OpenFileDialog()
        dlg.Filter = "Image files (*.bmp, *.wsq)|*.bmp;*.wsq"
        dlg.DefaultExt = "bmp"
        Dim result2 As DialogResult

        result2 = dlg.ShowDialog()

        If result2 <> DialogResult.OK Then
            tbxMessage.AppendText("Image file selection is cancelled by user" + vbCrLf)
            Exit Sub
        End If

        ' Stored before loading; Paint, Button3 and btnMatch read this field.
        m_szFilename1 = dlg.FileName

        If m_szFilename1.LastIndexOf(".bmp", StringComparison.OrdinalIgnoreCase) > 0 Then
            result = UFExtractor.LoadImageFromBMPFile(dlg.FileName, Image1, Width, Bpp)
            If result = UFE_STATUS.UFE_OK Then
                tbxMessage.AppendText("UFExtractor LoadImageFromBMPFile: OK" + vbCrLf)
            Else
                UFExtractor.GetErrorString(result, m_strError)
                tbxMessage.AppendText("UFExtractor LoadImageFromBMPFile: " & m_strError + vbCrLf)
                Exit Sub
            End If
        End If

        ' A separate If, not ElseIf: a name such as "a.bmp.wsq" matches both tests, both loaders
        ' run, and the WSQ result replaces the bitmap one.
        If m_szFilename1.LastIndexOf(".wsq", StringComparison.OrdinalIgnoreCase) > 0 Then
            result = UFExtractor.LoadImageFromWSQFile(dlg.FileName, Image1, Width, Bpp)
            If result = UFE_STATUS.UFE_OK Then
                tbxMessage.AppendText("UFExtractor LoadImageFromWSQFile: OK" + vbCrLf)
            Else
                UFExtractor.GetErrorString(result, m_strError)
                tbxMessage.AppendText("UFExtractor LoadImageFromWSQFile: " & m_strError + vbCrLf)
                Exit Sub
            End If
        End If

        Dim g As Graphics
        ' Drawing through CreateGraphics is not retained by the control; the form's Paint handler
        ' redraws from m_szFilename1 when the window is repainted.
        g = PictureBox1.CreateGraphics()
        Dim r As Rectangle
        r = New Rectangle(0, 0, PictureBox1.Width, PictureBox1.Height)
        Try
            ' Image1 stays Nothing when neither extension matched, so nothing is drawn.
            If Image1 IsNot Nothing Then
                UFExtractor.DrawImage(g, r, Image1, Width, Bpp)
            End If
        Finally
            ' Finally releases the Graphics even if DrawImage throws.
            g.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Extracts a template from the first stored image with the current combo settings and reports
    ''' its quality; if Button1 has not been used yet, ExtractTemplate logs that the name is empty.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Template(MAX_TEMPLATE_SIZE) As Byte
        Dim Enroll_Quality As Integer

        g_Extractor.DetectCore = False
        g_Extractor.TemplateSize = MAX_TEMPLATE_SIZE
        g_Extractor.UseSIF = False

        If cbMode.SelectedIndex = 0 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR200
        ElseIf cbMode.SelectedIndex = 1 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300
        ElseIf cbMode.SelectedIndex = 2 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2
        ElseIf cbMode.SelectedIndex = 3 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2_Ver2
        ElseIf cbMode.SelectedIndex = 4 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR500
        ElseIf cbMode.SelectedIndex = 5 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR600
        ElseIf cbMode.SelectedIndex = 6 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_GENERAL
        ElseIf cbMode.SelectedIndex = 7 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR550
        ElseIf cbMode.SelectedIndex = 8 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR700
        End If

        Select Case cbTemplateType.SelectedIndex
            Case 0
                g_Extractor.nTemplateType = 2001
            Case 1
                g_Extractor.nTemplateType = 2002
            Case 2
                g_Extractor.nTemplateType = 2003
        End Select

        'extract
        If (ExtractTemplate(g_Extractor, Template, Nothing, m_szFilename1, Enroll_Quality)) = True Then
            tbxMessage.AppendText("Template extraction is succeeded. Enroll Quality: " & Enroll_Quality & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Same as Button3 but for the second stored image, m_szFilename2, which Button6 sets.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Template(MAX_TEMPLATE_SIZE) As Byte
        Dim Enroll_Quality As Integer

        g_Extractor.DetectCore = False
        g_Extractor.TemplateSize = MAX_TEMPLATE_SIZE
        g_Extractor.UseSIF = False

        If cbMode.SelectedIndex = 0 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR200
        ElseIf cbMode.SelectedIndex = 1 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300
        ElseIf cbMode.SelectedIndex = 2 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2
        ElseIf cbMode.SelectedIndex = 3 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR300v2_Ver2
        ElseIf cbMode.SelectedIndex = 4 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR500
        ElseIf cbMode.SelectedIndex = 5 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR600
        ElseIf cbMode.SelectedIndex = 6 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_GENERAL
        ElseIf cbMode.SelectedIndex = 7 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR550
        ElseIf cbMode.SelectedIndex = 8 Then
            g_Extractor.Mode = UFE_MODE.UFE_MODE_SFR700
        End If

        Select Case cbTemplateType.SelectedIndex
            Case 0
                g_Extractor.nTemplateType = 2001
            Case 1
                g_Extractor.nTemplateType = 2002
            Case 2
                g_Extractor.nTemplateType = 2003
        End Select

        'extract
        If (ExtractTemplate(g_Extractor, Template, Nothing, m_szFilename2, Enroll_Quality)) = True Then
            tbxMessage.AppendText("Template extraction is succeeded. Enroll Quality: " & Enroll_Quality & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Images are not cached. Every paint reloads both stored files from disk and draws each that
    ''' loads into its picture box.
    ''' </summary>
    Private Sub Image_Demo_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim Bpp1, Width1 As Integer
        Dim Image1 As Byte() = Nothing

        Dim Bpp2, Width2 As Integer
        Dim Image2 As Byte() = Nothing

        Dim Result As UFE_STATUS

        ' Nothing compares equal to "", so an unset path skips this whole block.
        If m_szFilename1 <> "" Then
            ' With neither extension, no loader runs and Result keeps whatever value it already
            ' held.
            If m_szFilename1.LastIndexOf(".bmp", StringComparison.OrdinalIgnoreCase) > 0 Then
                Result = UFExtractor.LoadImageFromBMPFile(m_szFilename1, Image1, Width1, Bpp1)
            ElseIf m_szFilename1.LastIndexOf(".wsq", StringComparison.OrdinalIgnoreCase) > 0 Then
                Result = UFExtractor.LoadImageFromWSQFile(m_szFilename1, Image1, Width1, Bpp1)
            End If

            Dim g As Graphics
            g = PictureBox1.CreateGraphics()
            Dim r As Rectangle
            r = New Rectangle(0, 0, PictureBox1.Width, PictureBox1.Height)
            Try
                ' Both tests are needed: a loader can leave Image1 unset, and Result may not come
                ' from a loader at all.
                If Result = UFE_STATUS.UFE_OK AndAlso Image1 IsNot Nothing Then
                    UFExtractor.DrawImage(g, r, Image1, Width1, Bpp1)
                End If
            Finally
                g.Dispose()
            End Try
        End If

        If m_szFilename2 <> "" Then
            If m_szFilename2.LastIndexOf(".bmp", StringComparison.OrdinalIgnoreCase) > 0 Then
                Result = UFExtractor.LoadImageFromBMPFile(m_szFilename2, Image2, Width2, Bpp2)
            ElseIf m_szFilename2.LastIndexOf(".wsq", StringComparison.OrdinalIgnoreCase) > 0 Then
                Result = UFExtractor.LoadImageFromWSQFile(m_szFilename2, Image2, Width2, Bpp2)
            End If

            Dim g2 As Graphics
            ' PictureBox3 shows the second image, matching where Button6 draws it.
            g2 = PictureBox3.CreateGraphics()
            Dim r2 As Rectangle
            r2 = New Rectangle(0, 0, PictureBox3.Width, PictureBox3.Height)
            Try
                ' Result is shared with the first block, so when neither loader runs here it still
                ' holds the first image's status; the Image2 test is what stops a draw in that
                ' case.
                If Result = UFE_STATUS.UFE_OK AndAlso Image2 IsNot Nothing Then
                    UFExtractor.DrawImage(g2, r2, Image2, Width2, Bpp2)
                End If
            Finally
                g2.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same as Button1 for the second image: stores m_szFilename2 and draws the loaded image into
    ''' PictureBox3.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Image2 As Byte() = Nothing
        Dim Bpp As Integer
        Dim Width As Integer
        Dim result As UFE_STATUS

        Dim dlg As OpenFileDialog = New OpenFileDialog()
        dlg.Filter = "Bitmap files (*.bmp, *.wsq)|*.bmp;*.wsq"
        dlg.DefaultExt = "bmp"
        Dim result2 As DialogResult

        result2 = dlg.ShowDialog()

        If result2 <> DialogResult.OK Then
            tbxMessage.AppendText("Image file selection is cancelled by user" + vbCrLf)
            Exit Sub
        End If

        ' Stored before loading; Paint, Button5 and btnMatch read this field.
        m_szFilename2 = dlg.FileName

        If m_szFilename2.LastIndexOf(".bmp", StringComparison.OrdinalIgnoreCase) > 0 Then
            result = UFExtractor.LoadImageFromBMPFile(dlg.FileName, Image2, Width, Bpp)
            If result = UFE_STATUS.UFE_OK Then
                tbxMessage.AppendText("UFExtractor LoadImageFromBMPFile: OK" + vbCrLf)
            Else
                UFExtractor.GetErrorString(result, m_strError)
                tbxMessage.AppendText("UFExtractor LoadImageFromBMPFile: " & m_strError + vbCrLf)
                Exit Sub
            End If
        End If

        ' Again a separate If, so a name matching both extensions is loaded twice and the WSQ
        ' result is the one drawn.
        If m_szFilename2.LastIndexOf(".wsq", StringComparison.OrdinalIgnoreCase) > 0 Then
            result = UFExtractor.LoadImageFromWSQFile(dlg.FileName, Image2, Width, Bpp)
            If result = UFE_STATUS.UFE_OK Then
                tbxMessage.AppendText("UFExtractor LoadImageFromWSQFile: OK" + vbCrLf)
            Else
                UFExtractor.GetErrorString(result, m_strError)
                tbxMessage.AppendText("UFExtractor LoadImageFromWSQFile: " & m_strError + vbCrLf)
                Exit Sub
            End If
        End If

        Dim g As Graphics
        g = PictureBox3.CreateGraphics()
        Dim r As Rectangle
        r = New Rectangle(0, 0, PictureBox3.Width, PictureBox3.Height)
        Try
            ' Draws only if one of the loaders above filled Image2.
            If Image2 IsNot Nothing Then
                UFExtractor.DrawImage(g, r, Image2, Width, Bpp)
            End If
        Finally
            g.Dispose()
        End Try
    End Sub
End Class
