' Stand-in for the fingerprint image SDK that src/Image_Demo.vb imports (namespace Suprema). It holds
' only the members that the form calls. Bitmaps are read for real, and the template is a grid of
' ridge orientations computed from the pixels, in place of the SDK's minutiae. WSQ images are not
' decoded.

Public Enum UFE_STATUS
    UFE_OK = 0
    UFE_ERR_IMAGE_FILE = -1
    UFE_ERR_WSQ_NOT_SUPPORTED = -2
    UFE_ERR_INVALID_IMAGE = -3
    UFE_ERR_TEMPLATE_SIZE = -4
End Enum

Public Enum UFE_MODE
    UFE_MODE_SFR200
    UFE_MODE_SFR300
    UFE_MODE_SFR300v2
    UFE_MODE_SFR300v2_Ver2
    UFE_MODE_SFR500
    UFE_MODE_SFR600
    UFE_MODE_GENERAL
    UFE_MODE_SFR550
    UFE_MODE_SFR700
End Enum

Public Enum UFM_STATUS
    UFM_OK = 0
    UFM_ERR_INVALID_TEMPLATE = -1
    UFM_ERR_TEMPLATE_TYPE = -2
End Enum

''' <summary>
''' A template is two bytes of template type (low byte first), the grid's width and height, and
''' one byte a block: its ridge orientation in degrees (0 to 179), or NO_RIDGES.
''' </summary>
Friend Module UFTemplate
    Public Const HEADER_SIZE As Integer = 4
    Public Const GRID_SIZE As Integer = 12
    Public Const NO_RIDGES As Byte = 255
End Module

Public Class UFExtractor

    Public Property DetectCore As Boolean
    Public Property TemplateSize As Integer
    Public Property UseSIF As Boolean
    Public Property Mode As UFE_MODE
    Public Property nTemplateType As Integer

    ''' <summary>
    ''' Reads an 8-bit or 24-bit bitmap into gray pixels, one byte a pixel, row after row. Bpp is
    ''' the bits per pixel of that data, and the height is its length divided by Width.
    ''' </summary>
    Public Shared Function LoadImageFromBMPFile(ByVal szFilename As String, ByRef Image As Byte(), ByRef Width As Integer, ByRef Bpp As Integer) As UFE_STATUS
        Try
            Using Source As New Bitmap(szFilename)
                If Not Source.RawFormat.Equals(ImageFormat.Bmp) Then
                    Return UFE_STATUS.UFE_ERR_IMAGE_FILE
                End If

                ' The copy is 32-bit whatever the file holds, so one loop reads every depth.
                Using Copy As New Bitmap(Source)
                    Dim Data As BitmapData = Copy.LockBits(New Rectangle(0, 0, Copy.Width, Copy.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                    Dim Pixels(Data.Stride * Copy.Height - 1) As Byte
                    Marshal.Copy(Data.Scan0, Pixels, 0, Pixels.Length)
                    Copy.UnlockBits(Data)

                    Dim Gray(Copy.Width * Copy.Height - 1) As Byte
                    For y As Integer = 0 To Copy.Height - 1
                        For x As Integer = 0 To Copy.Width - 1
                            Dim p As Integer = y * Data.Stride + x * 4
                            Gray(y * Copy.Width + x) = CByte((Pixels(p + 2) * 299 + Pixels(p + 1) * 587 + Pixels(p) * 114) \ 1000)
                        Next
                    Next

                    Image = Gray
                    Width = Copy.Width
                    Bpp = 8
                End Using
            End Using
        Catch ex As Exception
            Return UFE_STATUS.UFE_ERR_IMAGE_FILE
        End Try
        Return UFE_STATUS.UFE_OK
    End Function

    Public Shared Function LoadImageFromWSQFile(ByVal szFilename As String, ByRef Image As Byte(), ByRef Width As Integer, ByRef Bpp As Integer) As UFE_STATUS
        Return UFE_STATUS.UFE_ERR_WSQ_NOT_SUPPORTED
    End Function

    Public Shared Sub GetErrorString(ByVal Status As UFE_STATUS, ByRef Message As String)
        Select Case Status
            Case UFE_STATUS.UFE_OK
                Message = "No error"
            Case UFE_STATUS.UFE_ERR_IMAGE_FILE
                Message = "The file is missing or is not a bitmap image"
            Case UFE_STATUS.UFE_ERR_WSQ_NOT_SUPPORTED
                Message = "WSQ images are not decoded by the stand-in of the image SDK"
            Case UFE_STATUS.UFE_ERR_INVALID_IMAGE
                Message = "The image is empty, too small, or its width and bits per pixel do not fit its data"
            Case UFE_STATUS.UFE_ERR_TEMPLATE_SIZE
                Message = "The template does not fit in the template size"
            Case Else
                Message = "Unknown error (" & Status & ")"
        End Select
    End Sub

    ''' <summary>
    ''' Draws the gray image scaled into the rectangle, and nothing when there is no image.
    ''' </summary>
    Public Shared Sub DrawImage(ByVal g As Graphics, ByVal r As Rectangle, ByVal Image As Byte(), ByVal Width As Integer, ByVal Bpp As Integer)
        If Not ImageFits(Image, Width, Bpp) Then
            Exit Sub
        End If

        Dim Height As Integer = Image.Length \ Width
        Using Picture As New Bitmap(Width, Height, PixelFormat.Format32bppArgb)
            Dim Data As BitmapData = Picture.LockBits(New Rectangle(0, 0, Width, Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim Pixels(Data.Stride * Height - 1) As Byte
            For y As Integer = 0 To Height - 1
                For x As Integer = 0 To Width - 1
                    Dim p As Integer = y * Data.Stride + x * 4
                    Pixels(p) = Image(y * Width + x)
                    Pixels(p + 1) = Image(y * Width + x)
                    Pixels(p + 2) = Image(y * Width + x)
                    Pixels(p + 3) = 255
                Next
            Next
            Marshal.Copy(Pixels, 0, Data.Scan0, Pixels.Length)
            Picture.UnlockBits(Data)
            g.DrawImage(Picture, r)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the template into the caller's array and its length into TemplateSize. The quality
    ''' is the image's contrast times the share of blocks that hold ridges, from 0 to 100.
    ''' </summary>
    Public Function Extract(ByVal Image As Byte(), ByVal Width As Integer, ByVal Bpp As Integer, ByVal Resolution As Integer, ByRef Template As Byte(), ByRef TemplateSize As Integer, ByRef Quality As Integer) As UFE_STATUS
        If Not ImageFits(Image, Width, Bpp) OrElse Width < GRID_SIZE * 3 OrElse Image.Length \ Width < GRID_SIZE * 3 Then
            Return UFE_STATUS.UFE_ERR_INVALID_IMAGE
        End If

        Dim Blocks As Integer = GRID_SIZE * GRID_SIZE
        Dim Size As Integer = HEADER_SIZE + Blocks
        If Template Is Nothing OrElse Template.Length < Size OrElse Me.TemplateSize < Size Then
            Return UFE_STATUS.UFE_ERR_TEMPLATE_SIZE
        End If

        Dim Height As Integer = Image.Length \ Width
        Dim Gxx(Blocks - 1), Gyy(Blocks - 1), Gxy(Blocks - 1), Count(Blocks - 1) As Double
        For y As Integer = 1 To Height - 2
            For x As Integer = 1 To Width - 2
                Dim gx As Integer = CInt(Image(y * Width + x + 1)) - Image(y * Width + x - 1)
                Dim gy As Integer = CInt(Image((y + 1) * Width + x)) - Image((y - 1) * Width + x)
                Dim b As Integer = (y * GRID_SIZE \ Height) * GRID_SIZE + x * GRID_SIZE \ Width
                Gxx(b) += gx * gx
                Gyy(b) += gy * gy
                Gxy(b) += gx * gy
                Count(b) += 1
            Next
        Next

        Template(0) = CByte(nTemplateType And &HFF)
        Template(1) = CByte((nTemplateType >> 8) And &HFF)
        Template(2) = GRID_SIZE
        Template(3) = GRID_SIZE
        Dim RidgeBlocks As Integer = 0
        For b As Integer = 0 To Blocks - 1
            ' A block whose mean squared gradient stays under 100 is taken as background.
            If (Gxx(b) + Gyy(b)) / Count(b) < 100 Then
                Template(HEADER_SIZE + b) = NO_RIDGES
            Else
                Dim Degrees As Double = 90 * Math.Atan2(2 * Gxy(b), Gxx(b) - Gyy(b)) / Math.PI
                Template(HEADER_SIZE + b) = CByte((Math.Round(Degrees) + 180) Mod 180)
                RidgeBlocks += 1
            End If
        Next
        TemplateSize = Size

        Dim Mean As Double = 0
        For Each Pixel As Byte In Image
            Mean += Pixel
        Next
        Mean /= Image.Length
        Dim Variance As Double = 0
        For Each Pixel As Byte In Image
            Variance += (Pixel - Mean) * (Pixel - Mean)
        Next
        Variance /= Image.Length
        Quality = CInt(Math.Min(1, Math.Sqrt(Variance) / 64) * RidgeBlocks * 100 / Blocks)
        Return UFE_STATUS.UFE_OK
    End Function

    Private Shared Function ImageFits(ByVal Image As Byte(), ByVal Width As Integer, ByVal Bpp As Integer) As Boolean
        Return Image IsNot Nothing AndAlso Image.Length > 0 AndAlso Width > 0 AndAlso Bpp = 8 AndAlso Image.Length Mod Width = 0
    End Function
End Class

Public Class UFMatcher

    Public Property InitResult As UFM_STATUS = UFM_STATUS.UFM_OK
    Public Property SecurityLevel As Integer
    Public Property UseSIF As Boolean
    Public Property nTemplateType As Integer

    Public Shared Sub GetErrorString(ByVal Status As UFM_STATUS, ByRef Message As String)
        Select Case Status
            Case UFM_STATUS.UFM_OK
                Message = "No error"
            Case UFM_STATUS.UFM_ERR_INVALID_TEMPLATE
                Message = "A template is empty, oversized or damaged"
            Case UFM_STATUS.UFM_ERR_TEMPLATE_TYPE
                Message = "A template's type is not the matcher's template type"
            Case Else
                Message = "Unknown error (" & Status & ")"
        End Select
    End Sub

    ''' <summary>
    ''' Two templates match when the share of their ridge blocks whose orientations differ by 15
    ''' degrees at most reaches 0.4 + 0.07 * SecurityLevel.
    ''' </summary>
    Public Function Verify(ByVal Template1 As Byte(), ByVal Template1Size As Integer, ByVal Template2 As Byte(), ByVal Template2Size As Integer, ByRef Matched As Boolean) As UFM_STATUS
        Dim Status As UFM_STATUS = CheckTemplate(Template1, Template1Size)
        If Status = UFM_STATUS.UFM_OK Then
            Status = CheckTemplate(Template2, Template2Size)
        End If
        If Status <> UFM_STATUS.UFM_OK Then
            Return Status
        End If
        If Template1(2) <> Template2(2) OrElse Template1(3) <> Template2(3) Then
            Return UFM_STATUS.UFM_ERR_INVALID_TEMPLATE
        End If

        Dim Compared As Integer = 0
        Dim Agreed As Integer = 0
        For i As Integer = HEADER_SIZE To Template1Size - 1
            If Template1(i) <> NO_RIDGES OrElse Template2(i) <> NO_RIDGES Then
                Compared += 1
                If Template1(i) <> NO_RIDGES AndAlso Template2(i) <> NO_RIDGES Then
                    Dim Difference As Integer = Math.Abs(CInt(Template1(i)) - Template2(i))
                    If Math.Min(Difference, 180 - Difference) <= 15 Then
                        Agreed += 1
                    End If
                End If
            End If
        Next
        Matched = Compared > 0 AndAlso Agreed / Compared >= 0.4 + 0.07 * SecurityLevel
        Return UFM_STATUS.UFM_OK
    End Function

    Private Function CheckTemplate(ByVal Template As Byte(), ByVal Size As Integer) As UFM_STATUS
        If Template Is Nothing OrElse Size <= HEADER_SIZE OrElse Size > Template.Length OrElse Size <> HEADER_SIZE + CInt(Template(2)) * Template(3) Then
            Return UFM_STATUS.UFM_ERR_INVALID_TEMPLATE
        End If
        If Template(0) + Template(1) * 256 <> nTemplateType Then
            Return UFM_STATUS.UFM_ERR_TEMPLATE_TYPE
        End If
        Return UFM_STATUS.UFM_OK
    End Function
End Class
