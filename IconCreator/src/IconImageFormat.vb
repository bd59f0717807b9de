''' <summary>
''' Describes an icon entry's size, bit depth and whether it is stored as PNG, and supplies the sort
''' order and display text used for icon lists. IconImage inherits it, so each image is also its own
''' format.
''' </summary>
Public Class IconImageFormat
    Implements IComparable(Of IconImageFormat)
    Private m_Width As Integer
    Public Overridable Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = Value
        End Set
    End Property
    Private m_Height As Integer
    Public Overridable Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal value As Integer)
            m_Height = value
        End Set
    End Property
    Private m_BitsPerPixel As Integer
    Public Property BitsPerPixel() As Integer
        Get
            Return m_BitsPerPixel
        End Get
        Set(ByVal value As Integer)
            m_BitsPerPixel = value
        End Set
    End Property
    Private m_IsPNG As Boolean
    Public Property IsPNG() As Boolean
        Get
            Return m_IsPNG
        End Get
        Set(ByVal value As Boolean)
            m_IsPNG = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every value at zero or False; subclasses set them through the properties afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal ImageWidth As Integer, ByVal ImageHeight As Integer, ByVal BitsPerPixel As Integer, ByVal IsPNG As Boolean)
        m_Width = ImageWidth
        m_Height = ImageHeight
        m_BitsPerPixel = BitsPerPixel
        m_IsPNG = IsPNG
    End Sub

    ''' <summary>
    ''' Each step compares other against this, so the order is descending: PNG entries come before
    ''' the rest, then larger width, larger height and higher bit depth first. Example: a 256 PNG
    ''' sorts before 48 x 48 at 32 bits, which sorts before 48 x 48 at 8 bits.
    ''' </summary>
    Public Function CompareTo(ByVal other As IconImageFormat) As Integer Implements IComparable(Of IconImageFormat).CompareTo
        If other.IsPNG = IsPNG Then
            If other.Width = Width Then
                If other.Height = Height Then
                    If BitsPerPixel = other.BitsPerPixel Then
                        Return 0
                    Else
                        Return other.BitsPerPixel.CompareTo(BitsPerPixel)
                    End If
                Else
                    Return other.Height.CompareTo(Height)
                End If
            Else
                Return other.Width.CompareTo(Width)
            End If
        Else
            ' Boolean orders False before True, so when this entry is PNG and the other is not,
            ' the result is -1 and this entry sorts first.
            Return other.IsPNG.CompareTo(IsPNG)
        End If

    End Function

    ''' <summary>
    ''' The text has two lines: the size, then a color label chosen from the bit depth. Depths 32
    ''' and 64 share one label, and any other depth gets the unknown label.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = m_Width.ToString & " x " & m_Height.ToString & vbNewLine
        Select Case m_BitsPerPixel
            Case 1
                ToString &= "2 Farben"
            Case 4
                ToString &= "16 Farben"
            Case 8
                ToString &= "256 Farben"
            Case 16
                ToString &= "65536 Farben"
            Case 24
                ToString &= "1,6 Mio. Farben"
            Case 32, 64 '64 von Microsoft vorgesehen aber noch nie gesehen!
                ToString &= "XP Farben"
            Case Else
                ToString &= "Unbekannte Farben"
        End Select
        If m_IsPNG Then ToString &= " (PNG)"
    End Function

End Class
