''' <summary>
''' Describes one document type for FormsManager: application titles, document names, extension,
''' icon file, grammatical gender, and factories for the document object and its window. The four
''' Txt_ phrases are not set here, because FormsManager's constructor fills them from Geschlecht and
''' DocumentName.
''' </summary>
Public MustInherit Class DateiDefinition
    Public MustOverride ReadOnly Property AppTitle As String
    Public MustOverride ReadOnly Property AppShortTitle As String
    Public MustOverride ReadOnly Property DocumentName As String
    Public MustOverride ReadOnly Property DocumentsName As String ' nicht direkt benötigt, aber vielleicht nützlich
    Public MustOverride ReadOnly Property IconFileName As String
    Public MustOverride ReadOnly Property Extension As String
    Public MustOverride ReadOnly Property PersonalFolderName As String
    Public MustOverride ReadOnly Property Geschlecht As Geschlechter
    Public Property Txt_diegeoeffneteDatei As String
    Public Property Txt_DieseDatei As String
    Public Property Txt_eineDatei As String
    Public Property Txt_sie As String

    Public MustOverride Function CreateFile(ByVal FileName As String) As Datei

    Public MustOverride Function CreateForm() As Form
End Class
