''' <summary>
''' Options dialog that edits the toolbar colour scheme through a shared ColorWheelToolStripRenderer
''' and picks the GIF background colour kept in My.Settings. The renderer's Changed event repaints
''' the form and the colour button, so any change made through the colour-wheel control shows at
''' once. The transparency check box and the colour dialog both write the same setting. Two flags,
''' m_Init and ColorDialogActive, keep the check box handler from overwriting a value that another
''' path has just set.
''' </summary>
Public Class frm_Options
    ''' <summary>
    ''' True until the constructor finishes. While it is set, the check box handler ignores the
    ''' Checked change made during setup.
    ''' </summary>
    Private m_Init As Boolean = True

    Public Sub New(ByVal Renderer As Ctls.ColorWheelToolStripRenderer)
        ColorDialogActive = False
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        m_Renderer = Renderer
        ColorWheelProfessionalTableControl1.Table = m_Renderer.BaseTable
        ColorWheelProfessionalTableControl1.StretchFactor = m_Renderer.StretchFactor
        ColorWheelProfessionalTableControl1.Hue = m_Renderer.ControlHue
        ' Builds the button's colour preview from the saved setting, with a border drawn in the
        ' renderer's dark separator pen.
        m_GifBackColorColorBitmapCreator = _
            New GifBackColorColorBitmapCreator(My.Settings.GifBackColor, m_Renderer.SeparatorDarkPen)
        ButtonGifBackColor.Image = m_GifBackColorColorBitmapCreator.Bitmap
        ' An alpha of zero means a transparent background, so the check box starts checked.
        If My.Settings.GifBackColor.A = 0 Then CheckBoxTransparent.Checked = True
        m_Init = False
        Me.BackColor = m_Renderer.ControlBackColor
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        ' Loads the install icon through a 16x16, 32-bit ImageList with magenta marked as
        ' transparent.
        Dim ImageList As System.Windows.Forms.ImageList
        ImageList = New System.Windows.Forms.ImageList
        ImageList.ImageSize = New System.Drawing.Size(16, 16)
        ImageList.ColorDepth = Windows.Forms.ColorDepth.Depth32Bit
        ImageList.Images.Add(My.Resources.install)
        ImageList.TransparentColor = Color.Magenta
        ButtonRegister.Image = ImageList.Images(0)
    End Sub
    Private WithEvents m_Renderer As Ctls.ColorWheelToolStripRenderer
    Private m_GifBackColorColorBitmapCreator As GifBackColorColorBitmapCreator

    ''' <summary>
    ''' When True, the check box handler leaves the setting alone.
    ''' </summary>
    Public ColorDialogActive As Boolean
    ''' <summary>
    ''' Keeps the form and the colour preview in step when the renderer's colours change elsewhere.
    ''' </summary>
    Private Sub m_Renderer_Changed() Handles m_Renderer.Changed
        Me.BackColor = m_Renderer.ControlBackColor
        m_GifBackColorColorBitmapCreator.BorderPen = m_Renderer.SeparatorDarkPen
        ButtonGifBackColor.Image = m_GifBackColorColorBitmapCreator.Bitmap
    End Sub
    ''' <summary>
    ''' Draws a raised border and two groove separators, dark over light, at fixed pixel rows
    ''' 192/193 and 242/243.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        With e.Graphics
            .DrawLine(m_Renderer.SeparatorLightPen, 0, 0, Me.Width - 1, 0)
            .DrawLine(m_Renderer.SeparatorDarkPen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
            .DrawLine(m_Renderer.SeparatorDarkPen, 0, 192, Me.Width - 1, 192)
            .DrawLine(m_Renderer.SeparatorLightPen, 0, 193, Me.Width - 1, 193)
            .DrawLine(m_Renderer.SeparatorDarkPen, 0, 242, Me.Width - 1, 242)
            .DrawLine(m_Renderer.SeparatorLightPen, 0, 243, Me.Width - 1, 243)
            .DrawLine(m_Renderer.SeparatorLightPen, 0, 0, 0, Me.Height - 1)
            .DrawLine(m_Renderer.SeparatorDarkPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
        End With
    End Sub
    ''' <summary>
    ''' Pushes the wheel's hue and stretch factor into the renderer, which then raises Changed back
    ''' to this form.
    ''' </summary>
    Private Sub ColorWheelProfessionalTableControl1_Changed() Handles ColorWheelProfessionalTableControl1.Changed
        m_Renderer.SetHueAndStretchFactor(ColorWheelProfessionalTableControl1.Hue, ColorWheelProfessionalTableControl1.StretchFactor)
    End Sub

    Private Sub ButtonGifBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGifBackColor.Click
        Dim ColorDialog As New ColorDialog
        ' Set before the dialog so that clearing the check box further down does not overwrite the
        ' chosen colour with LightGray.
        Me.ColorDialogActive = True
        If ColorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            My.Settings.GifBackColor = ColorDialog.Color
            m_GifBackColorColorBitmapCreator.Color = ColorDialog.Color
            ButtonGifBackColor.Image = m_GifBackColorColorBitmapCreator.Bitmap
            CheckBoxTransparent.Checked = False
        End If
        Me.ColorDialogActive = False
    End Sub

    Private Sub CheckBoxTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTransparent.CheckedChanged
        ' Does nothing while setup is running or another handler is active. Otherwise unchecking
        ' falls back to LightGray.
        If Me.ColorDialogActive OrElse m_Init Then
        ElseIf CheckBoxTransparent.Checked Then
            My.Settings.GifBackColor = Color.Transparent
            m_GifBackColorColorBitmapCreator.Color = Color.Transparent
            ButtonGifBackColor.Image = m_GifBackColorColorBitmapCreator.Bitmap
        Else
            My.Settings.GifBackColor = Color.LightGray
            m_GifBackColorColorBitmapCreator.Color = Color.LightGray
            ButtonGifBackColor.Image = m_GifBackColorColorBitmapCreator.Bitmap
        End If
    End Sub

    Private Sub ButtonRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRegister.Click
        ' Sets the flag for the duration of the message box and the registration call.
        Me.ColorDialogActive = True
        Dim Message As String = "Folgend wird der Dialog der Benutzerkontensteuerung zum Zugriff auf die Registry geöffnet. " & _
                    "Erst nach Bestätigung durch den Benutzer wird der aktuelle Datei-Typ in der Registry vermerkt."
        If MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
            ' Registers the file type using the program folder. This only happens after the user
            ' confirms with OK.
            My.Application.Manager.RegisterFileType(Application.StartupPath)
        End If
        Me.ColorDialogActive = False
    End Sub
End Class
