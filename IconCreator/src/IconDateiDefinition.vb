' Supplies the fixed settings for icon documents to the DateiDefinition base class. Each
' overridden property returns a private field that is set by its initializer and never changed.
' The two factory methods create an IconDatei for a given file name and a new frm_IconCreator
' form.
Imports Ctls

Public Class IconDateiDefinition
    Inherits DateiDefinition

    Private m_AppTitle As String = "IconCreator"
    Private m_AppShortTitle As String = "IconCreator"
    Private m_DocumentName As String = "Icon"
    Private m_DocumentsName As String = "Icons"
    ''' <summary>
    ''' IconFileName is reported as an empty string.
    ''' </summary>
    Private m_IconFileName As String = ""
    ''' <summary>
    ''' The extension includes its leading dot.
    ''' </summary>
    Private m_Extension As String = ".ico"
    Private m_PersonalFolderName As String = "Icons"
    Private m_Geschlecht As Geschlechter = Geschlechter.saechlich

    ''' <summary>
    ''' The file name is passed unchanged to the IconDatei constructor, and each call builds a new
    ''' instance.
    ''' </summary>
    Public Overrides Function CreateFile(ByVal FileName As String) As Ctls.Datei
        Return New IconDatei(FileName)
    End Function
    ''' <summary>
    ''' Each call returns a new form rather than reusing one.
    ''' </summary>
    Public Overrides Function CreateForm() As System.Windows.Forms.Form
        Return New frm_IconCreator()
    End Function

    Public Overrides ReadOnly Property AppTitle() As String
        Get
            Return m_AppTitle
        End Get
    End Property

    Public Overrides ReadOnly Property AppShortTitle() As String
        Get
            Return m_AppShortTitle
        End Get
    End Property

    Public Overrides ReadOnly Property DocumentName() As String
        Get
            Return m_DocumentName
        End Get
    End Property

    Public Overrides ReadOnly Property DocumentsName() As String
        Get
            Return m_DocumentsName
        End Get
    End Property

    Public Overrides ReadOnly Property IconFileName() As String
        Get
            Return m_IconFileName
        End Get
    End Property

    Public Overrides ReadOnly Property Extension() As String
        Get
            Return m_Extension
        End Get
    End Property

    Public Overrides ReadOnly Property PersonalFolderName() As String
        Get
            Return m_PersonalFolderName
        End Get
    End Property

    Public Overrides ReadOnly Property Geschlecht() As Ctls.Geschlechter
        Get
            Return m_Geschlecht
        End Get
    End Property
End Class
