' Stand-in for the Pegasus TwainPro scanner component (PegasusImaging.WinForms.TwainPro4), which no
' registry serves and which needs a TWAIN device this machine does not have: the scanner source is
' a set of image files picked in a file dialog, each one handed back as a scanned page (Picture) with
' the PostScan event, at the resolution and pixel type asked for. Only the members the main form's
' designer and Attachment.vb use.
Namespace PegasusImaging.WinForms.TwainPro4

    Public Enum tagenumCapability
        ICAP_XRESOLUTION
        ICAP_YRESOLUTION
        ICAP_PIXELTYPE
    End Enum

    Public Enum tagenumCapType
        TWON_ONEVALUE
    End Enum

    Public Enum tagenumEvaluationMode
        Standard
    End Enum

    Public Enum tagenumHAlign
        Standard
    End Enum

    Public Enum tagenumVAlign
        Standard
    End Enum

    Public Enum tagenumSubSample
        Standard = 2
    End Enum

    Public Enum tagenumSaveTIFFCompressionType
        Standard
    End Enum

    Public Enum tagenumTransferMode
        Standard
    End Enum

    ''' <summary>
    ''' SelectSource picks the page files. StartSession asks for them again when ShowUI is set or
    ''' none are picked, then raises PostScan once per page, up to MaxImages when that is above 0.
    ''' Resolution (dots per inch) and pixel type (0 black and white, 1 grey, 2 colour) are set
    ''' through Capability, CapValueOut and SetCapOut.
    ''' </summary>
    Public Class PICTwainPro
        Inherits System.ComponentModel.Component

        Public Event PostScan(ByVal sender As Object, ByVal e As EventArgs)

        'Caption, device and saving settings the designer sets; a file source has no use for them.
        Public Caption, FTPPassword, FTPUserName, Manufacturer, PICPassword, ProductFamily, ProductName As String
        Public ProxyServer, SN, VersionInfo As String
        Public CaptionHeight, CaptionLeft, CaptionTop, CaptionWidth, MaxImages As Integer
        Public SaveJPEGChromFactor, SaveJPEGLumFactor As Integer
        Public ClipCaption, CloseOnCancel, Debug, EnableExtCaps, SaveJPEGProgressive, SaveMultiPage, ShadowText As Boolean
        Public EvalMode As tagenumEvaluationMode
        Public HAlign As tagenumHAlign
        Public VAlign As tagenumVAlign
        Public SaveJPEGSubSampling As tagenumSubSample
        Public SaveTIFFCompression As tagenumSaveTIFFCompressionType
        Public TransferMode As tagenumTransferMode
        Public Font As Font
        Public ForeColor As Color

        Public ShowUI As Boolean
        Public Capability As tagenumCapability
        Public CapTypeOut As tagenumCapType
        Public CapValueOut As Single
        Private mstrFiles() As String
        Private msngResolution As Single
        Private mintPixelType As Integer = 2
        Private mobjPicture As Image

        ''' <summary>
        ''' The page last scanned.
        ''' </summary>
        Public ReadOnly Property Picture() As Image
            Get
                Return mobjPicture
            End Get
        End Property

        Public ReadOnly Property CapSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Sub SetCapOut()
            If Capability = tagenumCapability.ICAP_PIXELTYPE Then
                mintPixelType = CInt(CapValueOut)
            Else
                msngResolution = CapValueOut
            End If
        End Sub

        Public Sub SelectSource()
            Dim objOpenFileDialog As New OpenFileDialog
            objOpenFileDialog.Title = "Pages to scan"
            objOpenFileDialog.Filter = "Images|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff|All files|*.*"
            objOpenFileDialog.Multiselect = True
            If objOpenFileDialog.ShowDialog = DialogResult.OK Then mstrFiles = objOpenFileDialog.FileNames
            objOpenFileDialog.Dispose()
        End Sub

        ''' <summary>
        ''' A file source needs no session; kept so callers can open one before setting capabilities.
        ''' </summary>
        Public Sub OpenSession()
        End Sub

        Public Sub StartSession()
            If ShowUI Or mstrFiles Is Nothing Then SelectSource()
            If mstrFiles Is Nothing Then Return
            Dim intPage As Integer
            For intPage = 0 To mstrFiles.Length - 1
                If MaxImages > 0 And intPage >= MaxImages Then Exit For
                mobjPicture = Scan(mstrFiles(intPage))
                RaiseEvent PostScan(Me, EventArgs.Empty)
            Next
        End Sub

        ''' <summary>
        ''' Reads the page, scaled to the resolution asked for and drawn in grey, or in black and
        ''' white by a middle threshold, when that pixel type is asked for.
        ''' </summary>
        Private Function Scan(ByVal strFile As String) As Image
            Dim objSource As New Bitmap(strFile)
            Dim sngScale As Single = 1
            If msngResolution > 0 Then sngScale = msngResolution / objSource.HorizontalResolution
            Dim objPage As New Bitmap(Math.Max(1, CInt(objSource.Width * sngScale)), Math.Max(1, CInt(objSource.Height * sngScale)))
            objPage.SetResolution(objSource.HorizontalResolution * sngScale, objSource.VerticalResolution * sngScale)
            Dim objImageAttributes As New Imaging.ImageAttributes
            If mintPixelType < 2 Then
                Dim sngGrey() As Single = {0.3F, 0.3F, 0.3F, 0, 0}
                objImageAttributes.SetColorMatrix(New Imaging.ColorMatrix(New Single()() {sngGrey, _
                    New Single() {0.59F, 0.59F, 0.59F, 0, 0}, New Single() {0.11F, 0.11F, 0.11F, 0, 0}, _
                    New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}}))
            End If
            Dim objGraphics As Graphics = Graphics.FromImage(objPage)
            objGraphics.DrawImage(objSource, New Rectangle(0, 0, objPage.Width, objPage.Height), _
                                  0, 0, objSource.Width, objSource.Height, GraphicsUnit.Pixel, objImageAttributes)
            objGraphics.Dispose()
            objSource.Dispose()
            If mintPixelType = 0 Then
                Dim objData As Imaging.BitmapData = objPage.LockBits(New Rectangle(0, 0, objPage.Width, objPage.Height), _
                                                                     Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppArgb)
                Dim bytPixels(objData.Stride * objData.Height - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(objData.Scan0, bytPixels, 0, bytPixels.Length)
                Dim intByte As Integer
                For intByte = 0 To bytPixels.Length - 1
                    If intByte Mod 4 <> 3 Then bytPixels(intByte) = CByte(IIf(bytPixels(intByte - intByte Mod 4 + 1) < 128, 0, 255))
                Next
                Runtime.InteropServices.Marshal.Copy(bytPixels, 0, objData.Scan0, bytPixels.Length)
                objPage.UnlockBits(objData)
            End If
            Return objPage
        End Function
    End Class

End Namespace
