''' <summary>
''' Four undoable commands built on Ctls.Command that change the image set of an IconDatei. Each
''' keeps images only by their TempName strings and resolves them through GetImage at every step, so
''' Remove and Add can swap the same IconImage objects in and out of the file. RunFirst does the
''' real work once and records the names it produced. Redo and Undo then replay that work, so
''' RunFirst must come first. An empty replaced-image path means no image is being replaced.
''' </summary>
Public Class RemoveImageCommand
    Inherits Ctls.Command
    ''' <summary>
    ''' The file being edited; every step resolves images through it by name.
    ''' </summary>
    Private m_Datei As IconDatei
    Private m_ImagePath As String
    Public Sub New(ByVal Datei As IconDatei, ByVal ImagePath As String)
        m_Datei = Datei
        m_ImagePath = ImagePath
    End Sub
    ''' <summary>
    ''' Initial run of the command; Redo then repeats the same removal.
    ''' </summary>
    Public Overrides Sub RunFirst()
        Dim IconImage As IconImage = m_Datei.GetImage(m_ImagePath)
        m_Datei.Remove(IconImage)
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Bild entfernen"
        End Get
    End Property
    Public Overrides Sub Redo()
        Dim IconImage As IconImage = m_Datei.GetImage(m_ImagePath)
        m_Datei.Remove(IconImage)
    End Sub

    ''' <summary>
    ''' Works only while GetImage still resolves the removed image by its TempName.
    ''' </summary>
    Public Overrides Sub Undo()
        Dim IconImage As IconImage = m_Datei.GetImage(m_ImagePath)
        m_Datei.Add(IconImage)
    End Sub
End Class
Public Class CreateNewImageCommand
    Inherits Ctls.Command
    Private m_Datei As IconDatei
    Private m_Format As IconImageFormat
    Private m_TemplateImagePath As String
    ''' <summary>
    ''' Empty string means no image is being replaced, so every step skips that part.
    ''' </summary>
    Private m_ReplacedImagePath As String
    ''' <summary>
    ''' Filled only by RunFirst, which Redo and Undo then depend on.
    ''' </summary>
    Private m_NewImagePath As String
    Public Sub New(ByVal Datei As IconDatei, ByVal ReplacedImage As IconImage, ByVal NewFormat As IconImageFormat, ByVal TemplateImagePath As String)
        m_Datei = Datei
        If ReplacedImage Is Nothing Then
            m_ReplacedImagePath = ""
        Else
            m_ReplacedImagePath = ReplacedImage.TempName
        End If
        m_Format = NewFormat
        m_TemplateImagePath = TemplateImagePath
    End Sub

    Public Overrides Sub RunFirst()
        ' Removes the replaced image before adding, so for a moment neither image is in the file.
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Remove(ReplacedImage)
        End If
        ' Loads the template from disk. The DirectCast below assumes the loaded image is a Bitmap
        ' and throws otherwise.
        Dim ImageTemplate As System.Drawing.Image = System.Drawing.Image.FromFile(m_TemplateImagePath)
        m_NewImagePath = m_Datei.Add(m_Format, DirectCast(ImageTemplate, System.Drawing.Bitmap)).TempName
        ' Disposed only after Add returns, so Add must finish using the bitmap before this line.
        ImageTemplate.Dispose()
    End Sub
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Neues Bild anlegen"
        End Get
    End Property

    ''' <summary>
    ''' Re-adds the IconImage object that RunFirst created instead of building a new one from the
    ''' template file, which may have changed.
    ''' </summary>
    Public Overrides Sub Redo()
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Remove(ReplacedImage)
        End If
        Dim NewImage As IconImage = m_Datei.GetImage(m_NewImagePath)
        m_Datei.Add(NewImage)
    End Sub

    ''' <summary>
    ''' Reverses Redo in the opposite order: the new image leaves first, then the replaced image
    ''' comes back.
    ''' </summary>
    Public Overrides Sub Undo()
        Dim NewImage As IconImage = m_Datei.GetImage(m_NewImagePath)
        m_Datei.Remove(NewImage)
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Add(ReplacedImage)
        End If
    End Sub
End Class
Public Class CreateImageCloneCommand
    Inherits Ctls.Command
    Private m_Datei As IconDatei
    Private m_Format As IconImageFormat
    Private m_TemplateImagePath As String
    Private m_ReplacedImagePath As String
    Private m_NewImagePath As String
    Public Sub New(ByVal Datei As IconDatei, ByVal ReplacedImage As IconImage, ByVal NewFormat As IconImageFormat, ByVal TemplateImage As IconImage)
        m_Datei = Datei
        If ReplacedImage Is Nothing Then
            m_ReplacedImagePath = ""
        Else
            m_ReplacedImagePath = ReplacedImage.TempName
        End If
        m_Format = NewFormat
        ' Unlike ReplacedImage, TemplateImage is not checked, so passing Nothing throws here.
        m_TemplateImagePath = TemplateImage.TempName
    End Sub

    Public Overrides Sub RunFirst()
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Remove(ReplacedImage)
        End If
        ' The template is an image already in the file, found by name, so no file access or
        ' disposal is needed.
        Dim TemplateImage As IconImage = m_Datei.GetImage(m_TemplateImagePath)
        m_NewImagePath = m_Datei.Add(m_Format, TemplateImage.Bitmap).TempName
    End Sub
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Neues Bild anlegen"
        End Get
    End Property

    Public Overrides Sub Redo()
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Remove(ReplacedImage)
        End If
        Dim NewImage As IconImage = m_Datei.GetImage(m_NewImagePath)
        m_Datei.Add(NewImage)
    End Sub

    Public Overrides Sub Undo()
        Dim NewImage As IconImage = m_Datei.GetImage(m_NewImagePath)
        m_Datei.Remove(NewImage)
        If m_ReplacedImagePath <> "" Then
            Dim ReplacedImage As IconImage = m_Datei.GetImage(m_ReplacedImagePath)
            m_Datei.Add(ReplacedImage)
        End If
    End Sub
End Class
Public Class CreateAutoIconCommand
    Inherits Ctls.Command
    Private m_Datei As IconDatei
    Private m_ImagePath As String
    ''' <summary>
    ''' Names that CreateAutoIcon removed and added during RunFirst, kept so Redo and Undo can
    ''' replay the exact same change.
    ''' </summary>
    Private m_RemovedImageNames As Generic.List(Of String)
    Private m_AddedImageNames As Generic.List(Of String)

    Public Sub New(ByVal Datei As IconDatei, ByVal ImagePath As String)
        m_Datei = Datei
        m_ImagePath = ImagePath
        m_RemovedImageNames = New Generic.List(Of String)
        m_AddedImageNames = New Generic.List(Of String)
    End Sub
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Auto-Icon anlegen"
        End Get
    End Property

    ''' <summary>
    ''' CreateAutoIcon decides which images to remove and create. This command only records the
    ''' names it reports.
    ''' </summary>
    Public Overrides Sub RunFirst()
        Dim AutoIconInfo As IconDatei.AutoIconInfo = m_Datei.CreateAutoIcon(m_ImagePath)
        m_RemovedImageNames.AddRange(AutoIconInfo.RemovedImages.ToArray)
        m_AddedImageNames.AddRange(AutoIconInfo.CreatedImages.ToArray)
    End Sub

    ''' <summary>
    ''' Removes first, then adds, in the same order as the original run.
    ''' </summary>
    Public Overrides Sub Redo()
        For Each CurrentImageName As String In m_RemovedImageNames
            Dim CurrentImage As IconImage = m_Datei.GetImage(CurrentImageName)
            m_Datei.Remove(CurrentImage)
        Next
        For Each CurrentImageName As String In m_AddedImageNames
            Dim CurrentImage As IconImage = m_Datei.GetImage(CurrentImageName)
            m_Datei.Add(CurrentImage)
        Next
    End Sub

    ''' <summary>
    ''' Takes the added images out before restoring the removed ones, the reverse of Redo.
    ''' </summary>
    Public Overrides Sub Undo()
        For Each CurrentImageName As String In m_AddedImageNames
            Dim CurrentImage As IconImage = m_Datei.GetImage(CurrentImageName)
            m_Datei.Remove(CurrentImage)
        Next
        For Each CurrentImageName As String In m_RemovedImageNames
            Dim CurrentImage As IconImage = m_Datei.GetImage(CurrentImageName)
            m_Datei.Add(CurrentImage)
        Next
    End Sub
End Class
