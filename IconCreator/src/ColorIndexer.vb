''' <summary>
''' Maps every colour to an index in the given palette. A pixel with alpha below 128 counts as
''' transparent, and one palette slot is then given up for transparency.
''' </summary>
Public Class ColorIndexer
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

        Dim Helper As Integer() = New Integer(Colors.Length - 1) {}
        Dim ColorIndizes As New Dictionary(Of Color, Byte)
        Dim ColorUseCount As New Dictionary(Of Color, Integer)
        ' Only the first index of a colour that appears twice in the palette goes into the lookup,
        ' so an exact match never picks the later duplicate. Indices are stored as Byte, so the
        ' palette must have at most 256 entries.
        For LCopy2 As Integer = 0 To PaletteColors.Length - 1
            If Not ColorIndizes.ContainsKey(PaletteColors(LCopy2)) Then
                ColorIndizes.Add(PaletteColors(LCopy2), LCopy2)
                ColorUseCount.Add(PaletteColors(LCopy2), 0)
            End If
        Next
        Dim NONPALETTEPIXELCOUNT As Integer = 0
        For LCopy2 As Integer = 0 To Colors.Length - 1
            If Colors(LCopy2).A < 128 Then
                Helper(LCopy2) = -1
                NONPALETTEPIXELCOUNT += 1
            Else
                Dim Index As Integer = GetNearColorIndex(Colors(LCopy2), PaletteColors, ColorIndizes)
                ' Use is counted per colour rather than per slot, so duplicate palette entries
                ' share one counter.
                ColorUseCount(PaletteColors(Index)) = ColorUseCount(PaletteColors(Index)) + 1
                Helper(LCopy2) = Index
            End If
        Next

        ' Without transparent pixels the first-pass indices are final and TransparentColorIndex
        ' stays -1.
        If NONPALETTEPIXELCOUNT = 0 Then 'Keine Transparenten Pixel
            ReDim m_Indizes(Colors.Length - 1)
            For LCopy2 As Integer = 0 To Colors.Length - 1
                m_Indizes(LCopy2) = Helper(LCopy2)
            Next
        Else
            ' The transparent slot is the palette entry used by the fewest opaque pixels. The
            ' comparison is strict, so on a tie the lowest index wins.
            Dim InvalidColor As Integer = Integer.MaxValue
            Dim RD As Integer = 0
            For Each Col As Color In PaletteColors
                If ColorUseCount(Col) < InvalidColor Then
                    InvalidColor = ColorUseCount(Col)
                    m_TransparentColorIndex = RD
                End If
                RD += 1
            Next
            ' This array only keeps the transparent entry out of the nearest-colour search. The
            ' lookup still maps to positions in the full palette, so the stored indices match the
            ' bitmap's own palette.
            Dim NEWPaletteColors(PaletteColors.Length - 2) As Color
            ColorIndizes.Clear()
            For LCopy2 As Integer = 0 To PaletteColors.Length - 1
                If LCopy2 <> m_TransparentColorIndex Then
                    If LCopy2 < m_TransparentColorIndex Then
                        NEWPaletteColors(LCopy2) = PaletteColors(LCopy2)
                    ElseIf LCopy2 > m_TransparentColorIndex Then
                        NEWPaletteColors(LCopy2 - 1) = PaletteColors(LCopy2)
                    End If
                    If Not ColorIndizes.ContainsKey(PaletteColors(LCopy2)) Then
                        ColorIndizes.Add(PaletteColors(LCopy2), LCopy2)
                    End If
                End If
            Next
            ReDim m_Indizes(Colors.Length - 1)
            For LCopy2 As Integer = 0 To Colors.Length - 1
                If Colors(LCopy2).A < 128 Then
                    m_Indizes(LCopy2) = m_TransparentColorIndex
                Else
                    m_Indizes(LCopy2) = GetNearColorIndex(Colors(LCopy2), NEWPaletteColors, ColorIndizes)
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Returns the cached index for a colour seen before. Otherwise it takes the entry with the
    ''' smallest squared RGB distance, ignoring alpha, and caches the result. For example,
    ''' differences (10, 0, -3) give 100 + 0 + 9 = 109.
    ''' </summary>
    Private Function GetNearColorIndex(ByVal SCol As System.Drawing.Color, ByVal PaletteColors As System.Drawing.Color(), ByVal ColorIndizes As Dictionary(Of Color, Byte)) As Byte
        If ColorIndizes.ContainsKey(SCol) Then Return ColorIndizes(SCol)
        Dim kcol As Color = Nothing
        Dim dC As Integer = Integer.MaxValue
        For Each Col As System.Drawing.Color In PaletteColors
            Dim dR As Integer = (CInt(Col.R) - CInt(SCol.R))
            Dim dG As Integer = (CInt(Col.G) - CInt(SCol.G))
            Dim dB As Integer = (CInt(Col.B) - CInt(SCol.B))
            Dim dCol As Integer = (dR * dR + dG * dG + dB * dB)
            If dCol < dC Then
                kcol = Col
                dC = dCol
                ' A distance of zero cannot be beaten, so the search stops early.
                If dC = 0 Then
                    GetNearColorIndex = ColorIndizes(kcol)
                    ColorIndizes.Add(SCol, GetNearColorIndex)
                    Exit Function
                End If
            End If
        Next
        GetNearColorIndex = ColorIndizes(kcol)
        ColorIndizes.Add(SCol, GetNearColorIndex)
    End Function
End Class
