' Represents one open document behind a window: its path, read-only flag and title text, with
' change detection by file snapshots. The constructor reserves a temp file as the baseline,
' Zustand_Speichern fills it through the subclass's Speichern, and Veraendert saves the current
' content to a second temp file and compares it with the baseline, first by size and then by hash.
' Changes to Pfad, IsReadOnly or DisplayName rebuild FormText through RefreshTopText. Dispose
' deletes the baseline file.
Imports System.Windows.Forms
Imports System.IO

Public MustInherit Class Datei
    Implements IDisposable

    ''' <summary>
    ''' Raised only when RefreshTopText produces a title that differs from the current one, so a
    ''' setter call that changes nothing visible notifies nobody.
    ''' </summary>
    Public Event FormText_Changed()
    Public ReadOnly Property FormText As String
        Get
            Return m_FormText
        End Get
    End Property

    Private m_IsDisposed As Boolean

    Private m_Pfad As String = ""
    ''' <summary>
    ''' Die Datei
    ''' </summary>
    Public Property Pfad() As String
        Get
            Return m_Pfad
        End Get
        Set(ByVal value As String)
            If m_Pfad <> value Then
                m_Pfad = value
                ' A new path also replaces DisplayName with the bare file name, e.g.
                ' "C:\Docs\Brief.txt" gives "Brief", so a display name set earlier is lost.
                m_DisplayName = Path.GetFileNameWithoutExtension(m_Pfad)
                RefreshTopText()
            End If
        End Set
    End Property

    Private m_IsReadOnly As Boolean = False
    ''' <summary>
    ''' Gibt den Schreibschutz an
    ''' </summary>
    Public Property IsReadOnly() As Boolean
        Get
            Return m_IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            If m_IsReadOnly <> value Then
                m_IsReadOnly = value
                RefreshTopText()
            End If
        End Set
    End Property

    Private m_DisplayName As String = ""
    ''' <summary>
    ''' Der Name in der Titelleiste
    ''' </summary>
    Public Property DisplayName() As String
        Get
            Return m_DisplayName
        End Get
        Set(ByVal value As String)
            If m_DisplayName <> value Then
                m_DisplayName = value
                RefreshTopText()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used both for the real save and for both temp snapshots, so unchanged content has to produce
    ''' identical bytes or Veraendert reports a change.
    ''' </summary>
    Public MustOverride Function Speichern(ByVal Pfad As String) As Boolean

    Public MustOverride Function IsEmpty() As Boolean

    Public Sub New(ByVal FileName As String)
        m_Pfad = FileName
        ' With an empty name, DisplayName and FormText stay empty until the caller sets
        ' DisplayName.
        If FileName <> "" Then
            m_DisplayName = Path.GetFileNameWithoutExtension(FileName)
            RefreshTopText()
        End If
        ' GetTempFileName creates an empty file, so until Zustand_Speichern runs the baseline is
        ' zero bytes long.
        m_TempPath = Path.GetTempFileName
    End Sub

    Private m_FormText As String = ""
    Private Sub RefreshTopText()
        Dim NewFormText As String = m_DisplayName
        ' E.g. DisplayName "Brief" while read-only gives "Brief (schreibgeschützt)".
        If m_IsReadOnly Then NewFormText += " (schreibgeschützt)"
        If m_FormText <> NewFormText Then
            m_FormText = NewFormText
            RaiseEvent FormText_Changed()
        End If
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_IsDisposed Then
            If disposing Then

            End If
            ' Runs for both values of disposing, and only the baseline file is removed.
            If File.Exists(m_TempPath) Then
                File.Delete(m_TempPath)
            End If
        End If
        m_IsDisposed = True
    End Sub

    Private m_TempPath As String

    ''' <summary>
    ''' FormsManager calls this after creation and after each successful save, so later Veraendert
    ''' calls compare against that saved state.
    ''' </summary>
    Public Sub Zustand_Speichern()
        Speichern(m_TempPath)
    End Sub

    Public Function Veraendert() As Boolean
        Dim Temp As String = Path.GetTempFileName
        Speichern(Temp)

        Dim i1 As New FileInfo(m_TempPath)
        Dim i2 As New FileInfo(Temp)
        ' Different sizes already prove a change, so hashing is skipped, but the temp copy is
        ' still deleted first.
        If i1.Length <> i2.Length Then
            File.Delete(Temp)
            Return True
        End If

        ' Equal sizes: both files are hashed with the same algorithm and the results compared as
        ' hex strings.
        Dim h As System.Security.Cryptography.HashAlgorithm = System.Security.Cryptography.HashAlgorithm.Create()
        Dim s As New FileStream(m_TempPath, FileMode.Open, FileAccess.Read)
        Dim hashValue1() As Byte = h.ComputeHash(s)
        s.Close()
        s = New FileStream(Temp, FileMode.Open, FileAccess.Read)
        Dim hashValue2() As Byte = h.ComputeHash(s)
        s.Close()

        File.Delete(Temp)

        Return BitConverter.ToString(hashValue1) <> BitConverter.ToString(hashValue2)
    End Function


End Class
