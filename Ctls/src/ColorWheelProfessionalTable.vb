''' <summary>
''' Wraps a base ProfessionalColorTable and returns each of its colors after a hue adjustment, so
''' tool strips and menus drawn with this table can take on a different hue. GetColors_First reads
''' every base color into an AHSLColor field and gathers them in one list. It then records the
''' midpoint and the spread of their hues and seeds ControlHue from the ToolStripGradientMiddle
''' color. GetColors stretches every color around a midpoint that is shifted by the gap between the
''' stretched ToolStripGradientMiddle hue and ControlHue. The overridden color properties only
''' return each field's DisplayColor, so they show whatever the latest GetColors call produced.
''' Changing ControlHue or StretchFactor, or both at once, reruns GetColors and raises Changed,
''' while assigning a new BaseTable reruns both steps in order.
''' </summary>
Public Class ColorWheelProfessionalTable
    Inherits System.Windows.Forms.ProfessionalColorTable

#Region " Events "

    ''' <summary>
    ''' Raised after a change to the hue or the stretch has recomputed every color. It is raised by
    ''' the ControlHue and StretchFactor setters and by SetHueAndStretchFactor, and only when a
    ''' clamped value actually differs. The constructor and the BaseTable setter recompute colors
    ''' without raising it.
    ''' </summary>
    Public Event Changed()

#End Region

#Region " New "

    Public Sub New()
        ' The base constructor runs before any field here is set, so no override may be read by
        ' the base class in that span. Every AHSLColor field is still Nothing at that point.
        MyBase.New()

        ' Starts from a default table instance so that a new object can return colors at once,
        ' even before a caller assigns BaseTable.
        m_BaseTable = New ExampleColorTable
        ' The list must exist before GetColors_First runs, because that method clears it and
        ' refills it with the freshly built colors.
        m_AllColors = New List(Of AHSLColor)()
        ' The order is required: GetColors reads m_MidHue, m_StretchFactor, m_ControlHue and
        ' m_ToolStripGradientMiddle, and all four are set only by GetColors_First.
        GetColors_First()
        GetColors()

    End Sub

#End Region

#Region " Variables & Properties "

    ''' <summary>
    ''' The table whose colors are read and then adjusted. The BaseTable setter keeps this field
    ''' from ever becoming Nothing once the constructor has run.
    ''' </summary>
    Private m_BaseTable As ProfessionalColorTable
    ''' <summary>
    ''' The midpoint between the lowest and highest hue found in the base table. It is fixed until
    ''' the base table changes, and GetColors shifts a local copy of it rather than the field.
    ''' </summary>
    Private m_MidHue As Decimal
    ''' <summary>
    ''' Starts as the hue spread of the base table and afterwards holds the caller's value, which
    ''' the setters clamp to the range -1 to 1. It is passed to every AHSLColor when the colors are
    ''' stretched.
    ''' </summary>
    Private m_StretchFactor As Decimal
    ''' <summary>
    ''' The hue, clamped to 0 to 1 by the setters, that the stretched ToolStripGradientMiddle color
    ''' is steered toward in GetColors.
    ''' </summary>
    Private m_ControlHue As Double

    Public Property ControlHue() As Double
        Get
            Return Me.m_ControlHue
        End Get
        Set(ByVal value As Double)
            ' Clamps to 0 to 1 before comparing, so 1.5 is stored as 1 and -0.2 as 0.
            Dim NewControlHue As Double = Math.Max(Math.Min(value, 1), 0)
            ' Skips the recompute and the event when the clamped value equals the current one. For
            ' example, setting 1.7 while the hue is already 1 does nothing.
            If Me.m_ControlHue <> NewControlHue Then
                Me.m_ControlHue = NewControlHue
                GetColors()
                RaiseEvent Changed()
            End If
        End Set
    End Property

    Public Property StretchFactor() As Decimal
        Get
            Return Me.m_StretchFactor
        End Get
        Set(ByVal value As Decimal)
            ' Clamps to -1 to 1, so 2 becomes 1 and -3 becomes -1. The starting value set by
            ' GetColors_First does not pass through this clamp.
            Dim NewStretchFactor As Decimal = Math.Max(Math.Min(value, 1D), -1D)
            ' As with ControlHue, an unchanged clamped value causes neither a recompute nor a
            ' Changed event.
            If Me.m_StretchFactor <> NewStretchFactor Then
                Me.m_StretchFactor = NewStretchFactor
                GetColors()
                RaiseEvent Changed()
            End If
        End Set
    End Property

    Public Property BaseTable() As ProfessionalColorTable
        Get
            Return Me.m_BaseTable
        End Get
        Set(ByVal value As ProfessionalColorTable)
            ' Ignores Nothing, and also ignores the table already in use. Assigning the same
            ' instance again therefore does not reread its colors, even if that table's values
            ' have changed since.
            If Me.m_BaseTable IsNot value AndAlso value IsNot Nothing Then
                Me.m_BaseTable = value
                ' Builds new AHSLColor objects from the new table and overwrites m_MidHue,
                ' m_StretchFactor and m_ControlHue. Any hue or stretch a caller set earlier is
                ' lost, and unlike the ControlHue and StretchFactor setters, this setter raises no
                ' Changed event.
                GetColors_First()
                GetColors()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the same 56 AHSLColor objects as the fields below, so that the hue scan and the
    ''' recoloring can loop over them instead of naming each field. Work done through the list
    ''' reaches the overrides only because the list and the fields share the same object references.
    ''' </summary>
    Private m_AllColors As List(Of AHSLColor)

    ''' <summary>
    ''' There is one field per overridden color property. Each is replaced by GetColors_First and
    ''' updated in place by GetColors, and each property getter reads it.
    ''' </summary>
    Private m_ButtonCheckedGradientBegin As AHSLColor
    Private m_ButtonCheckedGradientEnd As AHSLColor
    Private m_ButtonCheckedGradientMiddle As AHSLColor
    Private m_ButtonCheckedHighlight As AHSLColor
    Private m_ButtonCheckedHighlightBorder As AHSLColor
    Private m_ButtonPressedBorder As AHSLColor
    Private m_ButtonPressedGradientBegin As AHSLColor
    Private m_ButtonPressedGradientEnd As AHSLColor
    Private m_ButtonPressedGradientMiddle As AHSLColor
    Private m_ButtonPressedHighlight As AHSLColor
    Private m_ButtonPressedHighlightBorder As AHSLColor
    Private m_ButtonSelectedBorder As AHSLColor
    Private m_ButtonSelectedGradientBegin As AHSLColor
    Private m_ButtonSelectedGradientEnd As AHSLColor
    Private m_ButtonSelectedGradientMiddle As AHSLColor
    Private m_ButtonSelectedHighlight As AHSLColor
    Private m_ButtonSelectedHighlightBorder As AHSLColor
    Private m_CheckBackground As AHSLColor
    Private m_CheckPressedBackground As AHSLColor
    Private m_CheckSelectedBackground As AHSLColor
    Private m_GripDark As AHSLColor
    Private m_GripLight As AHSLColor
    Private m_ImageMarginGradientBegin As AHSLColor
    Private m_ImageMarginGradientEnd As AHSLColor
    Private m_ImageMarginGradientMiddle As AHSLColor
    Private m_ImageMarginRevealedGradientBegin As AHSLColor
    Private m_ImageMarginRevealedGradientEnd As AHSLColor
    Private m_ImageMarginRevealedGradientMiddle As AHSLColor
    Private m_MenuBorder As AHSLColor
    Private m_MenuItemBorder As AHSLColor
    Private m_MenuItemPressedGradientBegin As AHSLColor
    Private m_MenuItemPressedGradientEnd As AHSLColor
    Private m_MenuItemPressedGradientMiddle As AHSLColor
    Private m_MenuItemSelected As AHSLColor
    Private m_MenuItemSelectedGradientBegin As AHSLColor
    Private m_MenuItemSelectedGradientEnd As AHSLColor
    Private m_MenuStripGradientBegin As AHSLColor
    Private m_MenuStripGradientEnd As AHSLColor
    Private m_OverflowButtonGradientBegin As AHSLColor
    Private m_OverflowButtonGradientEnd As AHSLColor
    Private m_OverflowButtonGradientMiddle As AHSLColor
    Private m_RaftingContainerGradientBegin As AHSLColor
    Private m_RaftingContainerGradientEnd As AHSLColor
    Private m_SeparatorDark As AHSLColor
    Private m_SeparatorLight As AHSLColor
    Private m_StatusStripGradientBegin As AHSLColor
    Private m_StatusStripGradientEnd As AHSLColor
    Private m_ToolStripBorder As AHSLColor
    Private m_ToolStripContentPanelGradientBegin As AHSLColor
    Private m_ToolStripContentPanelGradientEnd As AHSLColor
    Private m_ToolStripDropDownBackground As AHSLColor
    Private m_ToolStripGradientBegin As AHSLColor
    Private m_ToolStripGradientEnd As AHSLColor
    Private m_ToolStripGradientMiddle As AHSLColor
    Private m_ToolStripPanelGradientBegin As AHSLColor
    Private m_ToolStripPanelGradientEnd As AHSLColor

#End Region

#Region " Overrides "

#Region " Color-Properties "

    ''' <summary>
    ''' Each override only returns the DisplayColor of its matching field and does no work of its
    ''' own. The colors therefore change only when GetColors runs, and a caller that caches them
    ''' must listen for Changed.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ButtonCheckedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ButtonCheckedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ButtonCheckedGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlight() As System.Drawing.Color
        Get
            Return Me.m_ButtonCheckedHighlight.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As System.Drawing.Color
        Get
            Return Me.m_ButtonCheckedHighlightBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedBorder() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedHighlight.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As System.Drawing.Color
        Get
            Return Me.m_ButtonPressedHighlightBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlight() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedHighlight.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As System.Drawing.Color
        Get
            Return Me.m_ButtonSelectedHighlightBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property CheckBackground() As System.Drawing.Color
        Get
            Return Me.m_CheckBackground.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property CheckPressedBackground() As System.Drawing.Color
        Get
            Return Me.m_CheckPressedBackground.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground() As System.Drawing.Color
        Get
            Return Me.m_CheckSelectedBackground.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property GripDark() As System.Drawing.Color
        Get
            Return Me.m_GripDark.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight() As System.Drawing.Color
        Get
            Return Me.m_GripLight.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginRevealedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginRevealedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ImageMarginRevealedGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBorder() As System.Drawing.Color
        Get
            Return Me.m_MenuBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder() As System.Drawing.Color
        Get
            Return Me.m_MenuItemBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_MenuItemPressedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_MenuItemPressedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_MenuItemPressedGradientMiddle.DisplayColor
        End Get
    End Property

    ''' <summary>
    ''' MenuItemSelected is a single color, not part of a gradient group, yet it is stretched around
    ''' the same shifted midpoint as the gradient colors.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected() As System.Drawing.Color
        Get
            Return Me.m_MenuItemSelected.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_MenuItemSelectedGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_MenuItemSelectedGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_MenuStripGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_MenuStripGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_OverflowButtonGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_OverflowButtonGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_OverflowButtonGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_RaftingContainerGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_RaftingContainerGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorDark() As System.Drawing.Color
        Get
            Return Me.m_SeparatorDark.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As System.Drawing.Color
        Get
            Return Me.m_SeparatorLight.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_StatusStripGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_StatusStripGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder() As System.Drawing.Color
        Get
            Return Me.m_ToolStripBorder.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ToolStripContentPanelGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ToolStripContentPanelGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
        Get
            Return Me.m_ToolStripDropDownBackground.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ToolStripGradientBegin.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ToolStripGradientEnd.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle() As System.Drawing.Color
        Get
            Return Me.m_ToolStripGradientMiddle.DisplayColor
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As System.Drawing.Color
        Get
            Return Me.m_ToolStripPanelGradientBegin.DisplayColor
        End Get
    End Property

    ''' <summary>
    ''' This is the last of the overrides. A new override must also get a field, a line in
    ''' GetColors_First that builds it, and a list entry, or it will be left out of the hue scan and
    ''' the recoloring.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As System.Drawing.Color
        Get
            Return Me.m_ToolStripPanelGradientEnd.DisplayColor
        End Get
    End Property

#End Region

#End Region

#Region " Functions "

    ''' <summary>
    ''' Sets both values with one recompute and one Changed event, where two setter calls would
    ''' recompute twice and raise the event twice. For example, calling (0.4, 0.4) when the hue is
    ''' already 0.4 but the stretch is 0.2 still updates both values and raises Changed once.
    ''' </summary>
    Public Sub SetHueAndStretchFactor(ByVal ControlHue As Double, ByVal StretchFactor As Decimal)
        ' Applies the same clamps as the property setters, so this method and the properties
        ' accept the same range of values.
        Dim NewControlHue As Double = Math.Max(Math.Min(ControlHue, 1), 0)
        Dim NewStretchFactor As Decimal = Math.Max(Math.Min(StretchFactor, 1D), -1D)
        If Me.m_ControlHue <> NewControlHue OrElse Me.m_StretchFactor <> NewStretchFactor Then
            Me.m_ControlHue = NewControlHue
            Me.m_StretchFactor = NewStretchFactor
            GetColors()
            RaiseEvent Changed()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the working colors from m_BaseTable and derives the hue midpoint, the stretch
    ''' factor and the control hue from them. Every field below is replaced by a new object, so any
    ''' distance the old objects computed is discarded.
    ''' </summary>
    Private Sub GetColors_First()

        ' Each base color is converted once into an AHSLColor. Later hue changes act on these
        ' objects and never call back into the base table.
        Me.m_ButtonCheckedGradientBegin = New AHSLColor(Me.m_BaseTable.ButtonCheckedGradientBegin)
        Me.m_ButtonCheckedGradientEnd = New AHSLColor(Me.m_BaseTable.ButtonCheckedGradientEnd)
        Me.m_ButtonCheckedGradientMiddle = New AHSLColor(Me.m_BaseTable.ButtonCheckedGradientMiddle)
        Me.m_ButtonCheckedHighlight = New AHSLColor(Me.m_BaseTable.ButtonCheckedHighlight)
        Me.m_ButtonCheckedHighlightBorder = New AHSLColor(Me.m_BaseTable.ButtonCheckedHighlightBorder)
        Me.m_ButtonPressedBorder = New AHSLColor(Me.m_BaseTable.ButtonPressedBorder)
        Me.m_ButtonPressedGradientBegin = New AHSLColor(Me.m_BaseTable.ButtonPressedGradientBegin)
        Me.m_ButtonPressedGradientEnd = New AHSLColor(Me.m_BaseTable.ButtonPressedGradientEnd)
        Me.m_ButtonPressedGradientMiddle = New AHSLColor(Me.m_BaseTable.ButtonPressedGradientMiddle)
        Me.m_ButtonPressedHighlight = New AHSLColor(Me.m_BaseTable.ButtonPressedHighlight)
        Me.m_ButtonPressedHighlightBorder = New AHSLColor(Me.m_BaseTable.ButtonPressedHighlightBorder)
        Me.m_ButtonSelectedBorder = New AHSLColor(Me.m_BaseTable.ButtonSelectedBorder)
        Me.m_ButtonSelectedGradientBegin = New AHSLColor(Me.m_BaseTable.ButtonSelectedGradientBegin)
        Me.m_ButtonSelectedGradientEnd = New AHSLColor(Me.m_BaseTable.ButtonSelectedGradientEnd)
        Me.m_ButtonSelectedGradientMiddle = New AHSLColor(Me.m_BaseTable.ButtonSelectedGradientMiddle)
        Me.m_ButtonSelectedHighlight = New AHSLColor(Me.m_BaseTable.ButtonSelectedHighlight)
        Me.m_ButtonSelectedHighlightBorder = New AHSLColor(Me.m_BaseTable.ButtonSelectedHighlightBorder)
        Me.m_CheckBackground = New AHSLColor(Me.m_BaseTable.CheckBackground)
        Me.m_CheckPressedBackground = New AHSLColor(Me.m_BaseTable.CheckPressedBackground)
        Me.m_CheckSelectedBackground = New AHSLColor(Me.m_BaseTable.CheckSelectedBackground)
        Me.m_GripDark = New AHSLColor(Me.m_BaseTable.GripDark)
        Me.m_GripLight = New AHSLColor(Me.m_BaseTable.GripLight)
        Me.m_ImageMarginGradientBegin = New AHSLColor(Me.m_BaseTable.ImageMarginGradientBegin)
        Me.m_ImageMarginGradientEnd = New AHSLColor(Me.m_BaseTable.ImageMarginGradientEnd)
        Me.m_ImageMarginGradientMiddle = New AHSLColor(Me.m_BaseTable.ImageMarginGradientMiddle)
        Me.m_ImageMarginRevealedGradientBegin = New AHSLColor(Me.m_BaseTable.ImageMarginRevealedGradientBegin)
        Me.m_ImageMarginRevealedGradientEnd = New AHSLColor(Me.m_BaseTable.ImageMarginRevealedGradientEnd)
        Me.m_ImageMarginRevealedGradientMiddle = New AHSLColor(Me.m_BaseTable.ImageMarginRevealedGradientMiddle)
        Me.m_MenuBorder = New AHSLColor(Me.m_BaseTable.MenuBorder)
        Me.m_MenuItemBorder = New AHSLColor(Me.m_BaseTable.MenuItemBorder)
        Me.m_MenuItemPressedGradientBegin = New AHSLColor(Me.m_BaseTable.MenuItemPressedGradientBegin)
        Me.m_MenuItemPressedGradientEnd = New AHSLColor(Me.m_BaseTable.MenuItemPressedGradientEnd)
        Me.m_MenuItemPressedGradientMiddle = New AHSLColor(Me.m_BaseTable.MenuItemPressedGradientMiddle)
        Me.m_MenuItemSelected = New AHSLColor(Me.m_BaseTable.MenuItemSelected)
        Me.m_MenuItemSelectedGradientBegin = New AHSLColor(Me.m_BaseTable.MenuItemSelectedGradientBegin)
        Me.m_MenuItemSelectedGradientEnd = New AHSLColor(Me.m_BaseTable.MenuItemSelectedGradientEnd)
        Me.m_MenuStripGradientBegin = New AHSLColor(Me.m_BaseTable.MenuStripGradientBegin)
        Me.m_MenuStripGradientEnd = New AHSLColor(Me.m_BaseTable.MenuStripGradientEnd)
        Me.m_OverflowButtonGradientBegin = New AHSLColor(Me.m_BaseTable.OverflowButtonGradientBegin)
        Me.m_OverflowButtonGradientEnd = New AHSLColor(Me.m_BaseTable.OverflowButtonGradientEnd)
        Me.m_OverflowButtonGradientMiddle = New AHSLColor(Me.m_BaseTable.OverflowButtonGradientMiddle)
        Me.m_RaftingContainerGradientBegin = New AHSLColor(Me.m_BaseTable.RaftingContainerGradientBegin)
        Me.m_RaftingContainerGradientEnd = New AHSLColor(Me.m_BaseTable.RaftingContainerGradientEnd)
        Me.m_SeparatorDark = New AHSLColor(Me.m_BaseTable.SeparatorDark)
        Me.m_SeparatorLight = New AHSLColor(Me.m_BaseTable.SeparatorLight)
        Me.m_StatusStripGradientBegin = New AHSLColor(Me.m_BaseTable.StatusStripGradientBegin)
        Me.m_StatusStripGradientEnd = New AHSLColor(Me.m_BaseTable.StatusStripGradientEnd)
        Me.m_ToolStripBorder = New AHSLColor(Me.m_BaseTable.ToolStripBorder)
        Me.m_ToolStripContentPanelGradientBegin = New AHSLColor(Me.m_BaseTable.ToolStripContentPanelGradientBegin)
        Me.m_ToolStripContentPanelGradientEnd = New AHSLColor(Me.m_BaseTable.ToolStripContentPanelGradientEnd)
        Me.m_ToolStripDropDownBackground = New AHSLColor(Me.m_BaseTable.ToolStripDropDownBackground)
        Me.m_ToolStripGradientBegin = New AHSLColor(Me.m_BaseTable.ToolStripGradientBegin)
        Me.m_ToolStripGradientEnd = New AHSLColor(Me.m_BaseTable.ToolStripGradientEnd)
        Me.m_ToolStripGradientMiddle = New AHSLColor(Me.m_BaseTable.ToolStripGradientMiddle)
        Me.m_ToolStripPanelGradientBegin = New AHSLColor(Me.m_BaseTable.ToolStripPanelGradientBegin)
        Me.m_ToolStripPanelGradientEnd = New AHSLColor(Me.m_BaseTable.ToolStripPanelGradientEnd)

        ' The new objects must replace the old list entries. Otherwise GetColors would keep
        ' recoloring the old objects while the overrides read the new ones.
        Me.m_AllColors.Clear()
        Me.m_AllColors.Add(Me.m_ButtonCheckedGradientBegin)
        Me.m_AllColors.Add(Me.m_ButtonCheckedGradientEnd)
        Me.m_AllColors.Add(Me.m_ButtonCheckedGradientMiddle)
        Me.m_AllColors.Add(Me.m_ButtonCheckedHighlight)
        Me.m_AllColors.Add(Me.m_ButtonCheckedHighlightBorder)
        Me.m_AllColors.Add(Me.m_ButtonPressedBorder)
        Me.m_AllColors.Add(Me.m_ButtonPressedGradientBegin)
        Me.m_AllColors.Add(Me.m_ButtonPressedGradientEnd)
        Me.m_AllColors.Add(Me.m_ButtonPressedGradientMiddle)
        Me.m_AllColors.Add(Me.m_ButtonPressedHighlight)
        Me.m_AllColors.Add(Me.m_ButtonPressedHighlightBorder)
        Me.m_AllColors.Add(Me.m_ButtonSelectedBorder)
        Me.m_AllColors.Add(Me.m_ButtonSelectedGradientBegin)
        Me.m_AllColors.Add(Me.m_ButtonSelectedGradientEnd)
        Me.m_AllColors.Add(Me.m_ButtonSelectedGradientMiddle)
        Me.m_AllColors.Add(Me.m_ButtonSelectedHighlight)
        Me.m_AllColors.Add(Me.m_ButtonSelectedHighlightBorder)
        Me.m_AllColors.Add(Me.m_CheckBackground)
        Me.m_AllColors.Add(Me.m_CheckPressedBackground)
        Me.m_AllColors.Add(Me.m_CheckSelectedBackground)
        Me.m_AllColors.Add(Me.m_GripDark)
        Me.m_AllColors.Add(Me.m_GripLight)
        Me.m_AllColors.Add(Me.m_ImageMarginGradientBegin)
        Me.m_AllColors.Add(Me.m_ImageMarginGradientEnd)
        Me.m_AllColors.Add(Me.m_ImageMarginGradientMiddle)
        Me.m_AllColors.Add(Me.m_ImageMarginRevealedGradientBegin)
        Me.m_AllColors.Add(Me.m_ImageMarginRevealedGradientEnd)
        Me.m_AllColors.Add(Me.m_ImageMarginRevealedGradientMiddle)
        Me.m_AllColors.Add(Me.m_MenuBorder)
        Me.m_AllColors.Add(Me.m_MenuItemBorder)
        Me.m_AllColors.Add(Me.m_MenuItemPressedGradientBegin)
        Me.m_AllColors.Add(Me.m_MenuItemPressedGradientEnd)
        Me.m_AllColors.Add(Me.m_MenuItemPressedGradientMiddle)
        Me.m_AllColors.Add(Me.m_MenuItemSelected)
        Me.m_AllColors.Add(Me.m_MenuItemSelectedGradientBegin)
        Me.m_AllColors.Add(Me.m_MenuItemSelectedGradientEnd)
        Me.m_AllColors.Add(Me.m_MenuStripGradientBegin)
        Me.m_AllColors.Add(Me.m_MenuStripGradientEnd)
        Me.m_AllColors.Add(Me.m_OverflowButtonGradientBegin)
        Me.m_AllColors.Add(Me.m_OverflowButtonGradientEnd)
        Me.m_AllColors.Add(Me.m_OverflowButtonGradientMiddle)
        Me.m_AllColors.Add(Me.m_RaftingContainerGradientBegin)
        Me.m_AllColors.Add(Me.m_RaftingContainerGradientEnd)
        Me.m_AllColors.Add(Me.m_SeparatorDark)
        Me.m_AllColors.Add(Me.m_SeparatorLight)
        Me.m_AllColors.Add(Me.m_StatusStripGradientBegin)
        Me.m_AllColors.Add(Me.m_StatusStripGradientEnd)
        Me.m_AllColors.Add(Me.m_ToolStripBorder)
        Me.m_AllColors.Add(Me.m_ToolStripContentPanelGradientBegin)
        Me.m_AllColors.Add(Me.m_ToolStripContentPanelGradientEnd)
        Me.m_AllColors.Add(Me.m_ToolStripDropDownBackground)
        Me.m_AllColors.Add(Me.m_ToolStripGradientBegin)
        Me.m_AllColors.Add(Me.m_ToolStripGradientEnd)
        Me.m_AllColors.Add(Me.m_ToolStripGradientMiddle)
        Me.m_AllColors.Add(Me.m_ToolStripPanelGradientBegin)
        Me.m_AllColors.Add(Me.m_ToolStripPanelGradientEnd)

        ' These are sentinels for the min and max search. With 56 list entries, the first item
        ' always replaces both of them.
        Dim MinHue As Double = Double.MaxValue
        Dim MaxHue As Double = Double.MinValue
        For Each item As AHSLColor In Me.m_AllColors
            If item.Hue < MinHue Then MinHue = item.Hue
            If item.Hue > MaxHue Then MaxHue = item.Hue
        Next

        ' Takes the midpoint of the hue range; for example, hues from 0.1 to 0.5 give a midpoint
        ' of 0.3.
        Me.m_MidHue = New Decimal((MaxHue + MinHue) / 2)

        ' Takes the width of the hue range, so the same example gives 0.4. This is stored directly
        ' and skips the -1 to 1 clamp that the StretchFactor setter applies.
        Me.m_StretchFactor = New Decimal(MaxHue - MinHue)

        ' This must run after the min and max pass, because both values passed to each color
        ' depend on every hue in the list.
        For Each item As AHSLColor In Me.m_AllColors
            item.CalculateHueDistance(Me.m_MidHue, Me.m_StretchFactor)
        Next

        ' The control hue starts at the anchor color's own base hue, which replaces any value a
        ' caller set earlier.
        Me.m_ControlHue = Me.m_ToolStripGradientMiddle.Hue

    End Sub

    ''' <summary>
    ''' Recolors every entry in two steps. First it stretches the anchor color,
    ''' ToolStripGradientMiddle, to find where its hue lands. Then it shifts the midpoint and
    ''' stretches all colors around the shifted midpoint.
    ''' </summary>
    Private Sub GetColors()

        ' This uses the unshifted midpoint. Its only purpose is to measure how far the anchor's
        ' stretched hue sits from ControlHue.
        Me.m_ToolStripGradientMiddle.GetStretchedColor(Me.m_MidHue, Me.m_StretchFactor)

        ' Moves the midpoint against the gap between the two hues. For example, with a midpoint of
        ' 0.3, a stretched anchor hue of 0.35 and a ControlHue of 0.6, the gap is -0.25, so NewMid
        ' becomes 0.55, which is 0.25 higher. The result is not clamped and can fall outside 0 to
        ' 1.
        Dim NewMid As Decimal = Me.m_MidHue - New Decimal(Me.m_ToolStripGradientMiddle.StretchedHue - Me.m_ControlHue)

        ' The anchor is also in the list, so it is stretched again here around NewMid, which
        ' overwrites the trial result from the first step.
        For Each item As AHSLColor In Me.m_AllColors
            item.GetStretchedColor(NewMid, Me.m_StretchFactor)
        Next

    End Sub

#End Region

End Class
