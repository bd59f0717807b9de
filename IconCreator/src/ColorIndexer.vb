''' <summary>
''' Converts an array of ARGB pixels into palette index bytes for an indexed bitmap, treating any
''' pixel with alpha below 128 as transparent. A first pass maps each opaque pixel to its nearest
''' palette entry and counts how often each palette color is hit. If no pixel is transparent, those
''' indices are the result. Otherwise the least-used palette entry is given up as the transparent
''' slot, and a second pass remaps the opaque pixels against the remaining entries. Callers read
''' Indizes and TransparentColorIndex after construction. GetNearColorIndex fills a shared
''' color-to-index dictionary as it goes.
''' </summary>
Public Class ColorIndexer
    ''' <summary>
    ''' Stays -1 unless at least one transparent pixel is found.
    ''' </summary>
    Private m_TransparentColorIndex As Integer = -1
    Private m_Indizes As Byte()
    Public ReadOnly Property Indizes() As Byte()
        Get
            Return m_Indizes
        End Get
    End Property
    Public ReadOnly Property TransparentColorIndex() As Integer
        Get
            Return m_TransparentColorIndex
        End Get
    End Property
    ''' <summary>
    ''' Indexes ALL Colors. Ignores the Alphachannel
    ''' </summary>
    ''' <param name="Colors">The Colors to index.</param>
    ''' <param name="PaletteColors">The Palettecolors that can be used for indexing.</param>
    Public Sub New(ByVal Colors As System.Drawing.Color(), ByVal PaletteColors As System.Drawing.Color())
        'Problematisch sind Palettes mit teil-doppelten farben...
        'Es gibt Bitmaps die haben zwei gleiche Farben in der Palette...
        'Wird zum Indexieren natürlich nur die EINE der beiden gleichen Farben verwendet
        'Gibt es dann die Anzahl verwendeter Farbe wird das berücksichtigt

        Dim FirstIndizes As Integer() = New Integer(Colors.Length - 1) {}
        ' When the palette holds the same color twice, only its first index is stored, so
        ' duplicates share one index and one use count.
        Dim ColorIndizes As New Dictionary(Of Color, Byte)
        Dim ColorUseCount As New Dictionary(Of Color, Integer)
        For i As Integer = 0 To PaletteColors.Length - 1
            If Not ColorIndizes.ContainsKey(PaletteColors(i)) Then
                ColorIndizes.Add(PaletteColors(i), i)
                ColorUseCount.Add(PaletteColors(i), 0)
            End If
        Next
        Dim TransparentPixelCount As Integer = 0
        For i As Integer = 0 To Colors.Length - 1
            ' Alpha below 128 counts as transparent; the second pass uses the same threshold, so
            ' both passes agree on which pixels are transparent.
            If Colors(i).A < 128 Then
                FirstIndizes(i) = -1
                TransparentPixelCount += 1
            Else
                Dim Index As Integer = GetNearColorIndex(Colors(i), PaletteColors, ColorIndizes)
                ' Counted by color, not by index, so duplicate palette entries read the same
                ' shared count.
                ColorUseCount(PaletteColors(Index)) = ColorUseCount(PaletteColors(Index)) + 1
                FirstIndizes(i) = Index
            End If
        Next

        If TransparentPixelCount = 0 Then 'Keine Transparenten Pixel
            ReDim m_Indizes(Colors.Length - 1)
            For i As Integer = 0 To Colors.Length - 1
                m_Indizes(i) = FirstIndizes(i)
            Next
        Else
            ' Strict less-than keeps the earliest entry on ties; e.g. use counts 5, 0, 0 pick
            ' index 1.
            Dim MinUseCount As Integer = Integer.MaxValue
            Dim PaletteIndex As Integer = 0
            For Each Col As Color In PaletteColors
                If ColorUseCount(Col) < MinUseCount Then
                    MinUseCount = ColorUseCount(Col)
                    m_TransparentColorIndex = PaletteIndex
                End If
                PaletteIndex += 1
            Next
            ' Holds every palette color except the transparent one, so distance matching can never
            ' pick it for an opaque pixel.
            Dim NewPaletteColors(PaletteColors.Length - 2) As Color
            ColorIndizes.Clear()
            For i As Integer = 0 To PaletteColors.Length - 1
                If i <> m_TransparentColorIndex Then
                    If i < m_TransparentColorIndex Then
                        NewPaletteColors(i) = PaletteColors(i)
                    ElseIf i > m_TransparentColorIndex Then
                        NewPaletteColors(i - 1) = PaletteColors(i)
                    End If
                    If Not ColorIndizes.ContainsKey(PaletteColors(i)) Then
                        ' Maps to the original palette index i, not the position in
                        ' NewPaletteColors, so the results still index the bitmap's full palette.
                        ColorIndizes.Add(PaletteColors(i), i)
                    End If
                End If
            Next
            ReDim m_Indizes(Colors.Length - 1)
            For i As Integer = 0 To Colors.Length - 1
                If Colors(i).A < 128 Then
                    m_Indizes(i) = m_TransparentColorIndex
                Else
                    m_Indizes(i) = GetNearColorIndex(Colors(i), NewPaletteColors, ColorIndizes)
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Returns the palette index whose RGB is nearest by squared Euclidean distance, ignoring
    ''' alpha; among equally near entries the first wins. Each answer is added to ColorIndizes, so a
    ''' repeated pixel color is resolved by the lookup at the top. Example: pixel (10,20,30) against
    ''' (0,0,0) gives 100+400+900=1400 and against (16,16,16) gives 36+16+196=248, so the second
    ''' entry is chosen.
    ''' </summary>
    Private Function GetNearColorIndex(ByVal SCol As System.Drawing.Color, ByVal PaletteColors As System.Drawing.Color(), ByVal ColorIndizes As Dictionary(Of Color, Byte)) As Byte
        If ColorIndizes.ContainsKey(SCol) Then Return ColorIndizes(SCol)
        Dim NearestColor As Color = Nothing
        Dim MinDistance As Integer = Integer.MaxValue
        For Each Col As System.Drawing.Color In PaletteColors
            Dim dR As Integer = CInt(Col.R) - SCol.R
            Dim dG As Integer = CInt(Col.G) - SCol.G
            Dim dB As Integer = CInt(Col.B) - SCol.B
            Dim Distance As Integer = (dR * dR + dG * dG + dB * dB)
            If Distance < MinDistance Then
                NearestColor = Col
                MinDistance = Distance
                ' An exact RGB match cannot be beaten, so the search stops early.
                If MinDistance = 0 Then
                    GetNearColorIndex = ColorIndizes(NearestColor)
                    ColorIndizes.Add(SCol, GetNearColorIndex)
                    Exit Function
                End If
            End If
        Next
        GetNearColorIndex = ColorIndizes(NearestColor)
        ColorIndizes.Add(SCol, GetNearColorIndex)
    End Function
End Class
