Imports System.Windows.Forms
Imports System.Drawing
Imports System

''' <summary>
''' A ToolStripProfessionalRenderer given this table draws its strips and menus in these colours.
''' Any property not overridden here keeps the base ProfessionalColorTable value.
''' </summary>
Public Class ExampleColorTable
    Inherits ProfessionalColorTable

#Region " Members "
    ''' <summary>
    ''' Dim at class level makes these Private fields. Only the constructor sets them, so the scheme
    ''' is fixed for the life of each instance.
    ''' </summary>
    Dim m_ButtonCheckedGradientBegin As Color
    ''' <summary>
    ''' Each field backs the override of the same name without the m_ prefix. Fields are declared in
    ''' the same alphabetical order as those overrides. A new colour therefore needs three matching
    ''' pieces: a field here, an assignment in the constructor, and an override below.
    ''' </summary>
    Dim m_ButtonCheckedGradientEnd As Color
    Dim m_ButtonCheckedGradientMiddle As Color
    Dim m_ButtonCheckedHighlight As Color
    Dim m_ButtonCheckedHighlightBorder As Color
    Dim m_ButtonPressedBorder As Color
    Dim m_ButtonPressedGradientBegin As Color
    Dim m_ButtonPressedGradientEnd As Color
    Dim m_ButtonPressedGradientMiddle As Color
    Dim m_ButtonPressedHighlight As Color
    Dim m_ButtonPressedHighlightBorder As Color
    Dim m_ButtonSelectedBorder As Color
    Dim m_ButtonSelectedGradientBegin As Color
    Dim m_ButtonSelectedGradientEnd As Color
    Dim m_ButtonSelectedGradientMiddle As Color
    Dim m_ButtonSelectedHighlight As Color
    Dim m_ButtonSelectedHighlightBorder As Color
    ''' <summary>
    ''' The constructor gives the three check fields two distinct values. The plain background gets
    ''' its own colour, and the pressed and selected backgrounds get one shared colour.
    ''' </summary>
    Dim m_CheckBackground As Color
    Dim m_CheckPressedBackground As Color
    Dim m_CheckSelectedBackground As Color
    Dim m_GripDark As Color
    Dim m_GripLight As Color
    Dim m_ImageMarginGradientBegin As Color
    Dim m_ImageMarginGradientEnd As Color
    Dim m_ImageMarginGradientMiddle As Color
    Dim m_ImageMarginRevealedGradientBegin As Color
    Dim m_ImageMarginRevealedGradientEnd As Color
    Dim m_ImageMarginRevealedGradientMiddle As Color
    ''' <summary>
    ''' A field the constructor never assigns keeps the default Color value. Its override would then
    ''' return that default rather than the base class colour, so every field added here needs an
    ''' assignment in New.
    ''' </summary>
    Dim m_MenuBorder As Color
    Dim m_MenuItemBorder As Color
    Dim m_MenuItemPressedGradientBegin As Color
    Dim m_MenuItemPressedGradientEnd As Color
    Dim m_MenuItemPressedGradientMiddle As Color
    Dim m_MenuItemSelected As Color
    Dim m_MenuItemSelectedGradientBegin As Color
    Dim m_MenuItemSelectedGradientEnd As Color
    Dim m_MenuStripGradientBegin As Color
    Dim m_MenuStripGradientEnd As Color
    Dim m_OverflowButtonGradientBegin As Color
    Dim m_OverflowButtonGradientEnd As Color
    Dim m_OverflowButtonGradientMiddle As Color
    ''' <summary>
    ''' The rafting container pair sits between the overflow and separator fields only because of
    ''' alphabetical order. Its values belong to the group of strip and panel backgrounds that all
    ''' repeat the menu strip pair.
    ''' </summary>
    Dim m_RaftingContainerGradientBegin As Color
    Dim m_RaftingContainerGradientEnd As Color
    Dim m_SeparatorDark As Color
    Dim m_SeparatorLight As Color
    Dim m_StatusStripGradientBegin As Color
    Dim m_StatusStripGradientEnd As Color
    Dim m_ToolStripBorder As Color
    Dim m_ToolStripContentPanelGradientBegin As Color
    Dim m_ToolStripContentPanelGradientEnd As Color
    Dim m_ToolStripDropDownBackground As Color
    Dim m_ToolStripGradientBegin As Color
    Dim m_ToolStripGradientEnd As Color
    Dim m_ToolStripGradientMiddle As Color
    Dim m_ToolStripPanelGradientBegin As Color
    Dim m_ToolStripPanelGradientEnd As Color
#End Region

    ''' <summary>
    ''' Every colour comes from the three-argument Color.FromArgb, so alpha is always 255 and every
    ''' fill is opaque. Many entries repeat another entry's value instead of reading it. Changing
    ''' one leaves its twins as they were, so matched groups must be kept in step by hand.
    ''' </summary>
    Public Sub New()

        ' ButtonPressedGradientEnd repeats this value, so a pressed button's gradient ends on the
        ' colour a checked button's gradient starts with.
        m_ButtonCheckedGradientBegin = Color.FromArgb(&HFF, &H99, &HB9)
        ' This end colour and the middle colour below it appear in no other field, so the checked
        ' gradient's later stops can be retuned here alone. Example: &H4C is 76 and &HA6 is 166,
        ' so this line is red 255, green 76, blue 166.
        m_ButtonCheckedGradientEnd = Color.FromArgb(&HFF, &H4C, &HA6)
        m_ButtonCheckedGradientMiddle = Color.FromArgb(&HFF, &H75, &HB1)
        ' ButtonSelectedHighlight repeats this value.
        m_ButtonCheckedHighlight = Color.FromArgb(&HC4, &HED, &HDE)
        ' ButtonPressedHighlightBorder repeats this value.
        m_ButtonCheckedHighlightBorder = Color.FromArgb(&H31, &HC4, &H8C)
        ' ButtonSelectedBorder and MenuItemBorder repeat this value, so pressed buttons, selected
        ' buttons and menu items share one border colour.
        m_ButtonPressedBorder = Color.FromArgb(0, &H80, &H80)
        ' CheckPressedBackground and CheckSelectedBackground repeat this value.
        m_ButtonPressedGradientBegin = Color.FromArgb(&HFE, &H3E, &HBB)
        ' FromArgb throws ArgumentException for any argument outside 0 to 255. Every literal in
        ' this constructor is at most two hex digits, so none can exceed &HFF, which is 255.
        m_ButtonPressedGradientEnd = Color.FromArgb(&HFF, &H99, &HB9)
        ' The pressed middle colour is unique to this field. Only the begin and end stops of the
        ' pressed gradient are tied to other fields.
        m_ButtonPressedGradientMiddle = Color.FromArgb(&HFF, &H6B, &HBA)
        ' The pressed highlight has its own value, while the pressed highlight border on the next
        ' line is tied to the checked state.
        m_ButtonPressedHighlight = Color.FromArgb(&H98, &HE2, &HC5)
        m_ButtonPressedHighlightBorder = Color.FromArgb(&H31, &HC4, &H8C)
        ' No assignment reads another field, so the order of these lines carries no dependency.
        ' For the same reason, a repeated value here does not follow its twin when the twin is
        ' edited.
        m_ButtonSelectedBorder = Color.FromArgb(0, &H80, &H80)
        ' MenuItemSelectedGradientBegin and MenuItemSelectedGradientEnd repeat this begin and end
        ' pair, so a selected menu item and a selected button get the same gradient ends.
        m_ButtonSelectedGradientBegin = Color.FromArgb(&HFF, &HE0, &HE0)
        m_ButtonSelectedGradientEnd = Color.FromArgb(&HFF, &H8A, &HBD)
        ' No menu-item field copies this middle colour. Selected buttons and selected menu items
        ' therefore share only the outer stops of their gradients.
        m_ButtonSelectedGradientMiddle = Color.FromArgb(&HFF, &HAD, &HCB)
        ' This must be edited together with ButtonCheckedHighlight to keep the checked and
        ' selected highlights equal.
        m_ButtonSelectedHighlight = Color.FromArgb(&HC4, &HED, &HDE)
        ' This is the only highlight border that differs from the value shared by the checked and
        ' pressed states.
        m_ButtonSelectedHighlightBorder = Color.FromArgb(0, &H80, 0)
        ' The unpressed, unselected check background differs from the pressed and selected ones,
        ' which share one value.
        m_CheckBackground = Color.FromArgb(&HFF, &H70, &HAE)
        ' CheckPressedBackground and CheckSelectedBackground are separate fields holding equal
        ' values. Either one can be given a different colour without touching the other.
        m_CheckPressedBackground = Color.FromArgb(&HFE, &H3E, &HBB)
        m_CheckSelectedBackground = Color.FromArgb(&HFE, &H3E, &HBB)
        ' GripDark appears in no other field.
        m_GripDark = Color.FromArgb(&H28, &H77, &H5C)
        ' All three channels are &HFF, that is 255 each, so GripLight is pure white. No other
        ' field in the table shares this value.
        m_GripLight = Color.FromArgb(&HFF, &HFF, &HFF)
        ' ToolStripGradientBegin, End and Middle repeat this three-colour set exactly.
        ' MenuItemPressedGradientBegin and End share only the begin and end values.
        m_ImageMarginGradientBegin = Color.FromArgb(&HE6, &HFF, &HF4)
        ' The image margin's end stop is also used by the tool strip gradient and by the pressed
        ' menu item gradient.
        m_ImageMarginGradientEnd = Color.FromArgb(&H7B, &HE0, &HB8)
        ' This middle stop is copied only by ToolStripGradientMiddle. The pressed menu item takes
        ' its middle from the revealed margin instead.
        m_ImageMarginGradientMiddle = Color.FromArgb(&HCA, &HFC, &HE5)
        ' The revealed margin's begin and end stops appear only here. Its middle stop is the one
        ' shared with the pressed menu item.
        m_ImageMarginRevealedGradientBegin = Color.FromArgb(&HCB, &HF6, &HE4)
        m_ImageMarginRevealedGradientEnd = Color.FromArgb(&H74, &HD8, &HB0)
        ' MenuItemPressedGradientMiddle repeats this middle value, so a pressed menu item mixes
        ' the plain image margin's ends with the revealed margin's middle.
        m_ImageMarginRevealedGradientMiddle = Color.FromArgb(&H9F, &HF9, &HD3)
        ' This differs from MenuItemBorder, so the drop-down outline and the item outline can be
        ' changed apart.
        m_MenuBorder = Color.FromArgb(0, &H94, &H68)
        ' MenuItemBorder is the third copy of the ButtonPressedBorder value. Example: 0, &H80,
        ' &H80 is red 0, green 128, blue 128.
        m_MenuItemBorder = Color.FromArgb(0, &H80, &H80)
        m_MenuItemPressedGradientBegin = Color.FromArgb(&HE6, &HFF, &HF4)
        m_MenuItemPressedGradientEnd = Color.FromArgb(&H7B, &HE0, &HB8)
        m_MenuItemPressedGradientMiddle = Color.FromArgb(&H9F, &HF9, &HD3)
        ' MenuItemSelected is a single flat colour, separate from the selected gradient pair two
        ' lines below, and it appears in no other field.
        m_MenuItemSelected = Color.FromArgb(&HFF, &HC2, &HD3)
        m_MenuItemSelectedGradientBegin = Color.FromArgb(&HFF, &HE0, &HE0)
        m_MenuItemSelectedGradientEnd = Color.FromArgb(&HFF, &H8A, &HBD)
        ' RaftingContainer, StatusStrip, ToolStripContentPanel and ToolStripPanel repeat this
        ' begin and end pair, so all of these backgrounds match. Change all five pairs together to
        ' keep them matching.
        m_MenuStripGradientBegin = Color.FromArgb(&H9E, &HF5, &HD5)
        m_MenuStripGradientEnd = Color.FromArgb(&HC2, &HFA, &HE3)
        ' The three overflow button stops are unique to these fields. Example of the span: the red
        ' channel runs from &H80, which is 128, at the begin stop to 0 at the end stop.
        m_OverflowButtonGradientBegin = Color.FromArgb(&H80, &HFA, &HC9)
        m_OverflowButtonGradientEnd = Color.FromArgb(0, &H8F, &H5A)
        m_OverflowButtonGradientMiddle = Color.FromArgb(&H53, &HD0, &HA4)
        ' This is the second of five copies of the menu strip begin and end pair.
        m_RaftingContainerGradientBegin = Color.FromArgb(&H9E, &HF5, &HD5)
        m_RaftingContainerGradientEnd = Color.FromArgb(&HC2, &HFA, &HE3)
        ' SeparatorDark and SeparatorLight each appear in no other field, so either separator
        ' colour can be changed alone.
        m_SeparatorDark = Color.FromArgb(&H6C, &HCB, &HAA)
        m_SeparatorLight = Color.FromArgb(&HF0, &HFF, &HF6)
        ' This is the third copy of the menu strip pair.
        m_StatusStripGradientBegin = Color.FromArgb(&H9E, &HF5, &HD5)
        m_StatusStripGradientEnd = Color.FromArgb(&HC2, &HFA, &HE3)
        ' ToolStripBorder and MenuBorder are separate values, so the tool strip outline and the
        ' menu outline can be changed independently.
        m_ToolStripBorder = Color.FromArgb(&H3B, &H9B, &H75)
        ' This is the fourth copy of the menu strip pair.
        m_ToolStripContentPanelGradientBegin = Color.FromArgb(&H9E, &HF5, &HD5)
        m_ToolStripContentPanelGradientEnd = Color.FromArgb(&HC2, &HFA, &HE3)
        ' All three channels are &HF5, which is 245, so the drop-down background has no tint.
        ' GripLight is the only other field whose channels are all equal.
        m_ToolStripDropDownBackground = Color.FromArgb(&HF5, &HF5, &HF5)
        ' These three tool strip stops copy the image margin set. Editing either set alone breaks
        ' the match between them.
        m_ToolStripGradientBegin = Color.FromArgb(&HE6, &HFF, &HF4)
        m_ToolStripGradientEnd = Color.FromArgb(&H7B, &HE0, &HB8)
        m_ToolStripGradientMiddle = Color.FromArgb(&HCA, &HFC, &HE5)
        ' This is the fifth and last copy of the menu strip pair. Any change to that pair must
        ' also be made here.
        m_ToolStripPanelGradientBegin = Color.FromArgb(&H9E, &HF5, &HD5)
        m_ToolStripPanelGradientEnd = Color.FromArgb(&HC2, &HFA, &HE3)

    End Sub

#Region " ProfessionalColorTable Support "
    ''' <summary>
    ''' Each override returns its field as the constructor set it, whatever the base class's
    ''' UseSystemColors setting. There are no setters.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As System.Drawing.Color
        Get
            ' Color is a Structure, so the getter hands back a value copy, and a caller cannot
            ' alter the stored field through it.
            Return m_ButtonCheckedGradientBegin
        End Get
    End Property

    ''' <summary>
    ''' Overrides ReadOnly has to match the base property's read-only declaration. A Set block would
    ''' make this no longer match the overridden property.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As System.Drawing.Color
        Get
            Return m_ButtonCheckedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As System.Drawing.Color
        Get
            Return m_ButtonCheckedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' Returns the same colour as ButtonSelectedHighlight because the constructor assigns equal
    ''' values, not because either property reads the other.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedHighlight() As System.Drawing.Color
        Get
            Return m_ButtonCheckedHighlight
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As System.Drawing.Color
        Get
            Return m_ButtonCheckedHighlightBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedBorder() As System.Drawing.Color
        Get
            Return m_ButtonPressedBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As System.Drawing.Color
        Get
            Return m_ButtonPressedGradientBegin
        End Get
    End Property

    ''' <summary>
    ''' Equals ButtonCheckedGradientBegin only through matching constructor literals.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As System.Drawing.Color
        Get
            Return m_ButtonPressedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As System.Drawing.Color
        Get
            Return m_ButtonPressedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlight() As System.Drawing.Color
        Get
            Return m_ButtonPressedHighlight
        End Get
    End Property

    ''' <summary>
    ''' Equals ButtonCheckedHighlightBorder through matching constructor literals.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As System.Drawing.Color
        Get
            Return m_ButtonPressedHighlightBorder
        End Get
    End Property

    ''' <summary>
    ''' Returns a value equal to ButtonPressedBorder and MenuItemBorder.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedBorder() As System.Drawing.Color
        Get
            Return m_ButtonSelectedBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As System.Drawing.Color
        Get
            Return m_ButtonSelectedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As System.Drawing.Color
        Get
            Return m_ButtonSelectedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As System.Drawing.Color
        Get
            Return m_ButtonSelectedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlight() As System.Drawing.Color
        Get
            Return m_ButtonSelectedHighlight
        End Get
    End Property

    ''' <summary>
    ''' The only highlight border with its own value. Example: 0, &amp;H80, 0 is red 0, green 128,
    ''' blue 0.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As System.Drawing.Color
        Get
            Return m_ButtonSelectedHighlightBorder
        End Get
    End Property

    Public Overrides ReadOnly Property CheckBackground() As System.Drawing.Color
        Get
            Return m_CheckBackground
        End Get
    End Property

    ''' <summary>
    ''' Returns the same colour as ButtonPressedGradientBegin and CheckSelectedBackground.
    ''' </summary>
    Public Overrides ReadOnly Property CheckPressedBackground() As System.Drawing.Color
        Get
            Return m_CheckPressedBackground
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground() As System.Drawing.Color
        Get
            Return m_CheckSelectedBackground
        End Get
    End Property

    ''' <summary>
    ''' GripDark and GripLight are read independently. Nothing here ties one to the other.
    ''' </summary>
    Public Overrides ReadOnly Property GripDark() As System.Drawing.Color
        Get
            Return m_GripDark
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight() As System.Drawing.Color
        Get
            Return m_GripLight
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin() As System.Drawing.Color
        Get
            Return m_ImageMarginGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As System.Drawing.Color
        Get
            Return m_ImageMarginGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As System.Drawing.Color
        Get
            Return m_ImageMarginGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As System.Drawing.Color
        Get
            Return m_ImageMarginRevealedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As System.Drawing.Color
        Get
            Return m_ImageMarginRevealedGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Shares its value with MenuItemPressedGradientMiddle.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As System.Drawing.Color
        Get
            Return m_ImageMarginRevealedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' Distinct from MenuItemBorder and from ToolStripBorder.
    ''' </summary>
    Public Overrides ReadOnly Property MenuBorder() As System.Drawing.Color
        Get
            Return m_MenuBorder
        End Get
    End Property

    ''' <summary>
    ''' Equal to ButtonPressedBorder by matching literals.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemBorder() As System.Drawing.Color
        Get
            Return m_MenuItemBorder
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As System.Drawing.Color
        Get
            Return m_MenuItemPressedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As System.Drawing.Color
        Get
            Return m_MenuItemPressedGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Takes its colour from the revealed margin set, while the begin and end stops come from the
    ''' plain margin set.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As System.Drawing.Color
        Get
            Return m_MenuItemPressedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelected() As System.Drawing.Color
        Get
            Return m_MenuItemSelected
        End Get
    End Property

    ''' <summary>
    ''' MenuItemSelectedGradientBegin and MenuItemSelectedGradientEnd repeat the selected button's
    ''' outer stops.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As System.Drawing.Color
        Get
            Return m_MenuItemSelectedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As System.Drawing.Color
        Get
            Return m_MenuItemSelectedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientBegin() As System.Drawing.Color
        Get
            Return m_MenuStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd() As System.Drawing.Color
        Get
            Return m_MenuStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin() As System.Drawing.Color
        Get
            Return m_OverflowButtonGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd() As System.Drawing.Color
        Get
            Return m_OverflowButtonGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As System.Drawing.Color
        Get
            Return m_OverflowButtonGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' RaftingContainer, StatusStrip, ToolStripContentPanel and ToolStripPanel all return the menu
    ''' strip pair.
    ''' </summary>
    Public Overrides ReadOnly Property RaftingContainerGradientBegin() As System.Drawing.Color
        Get
            Return m_RaftingContainerGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd() As System.Drawing.Color
        Get
            Return m_RaftingContainerGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorDark() As System.Drawing.Color
        Get
            Return m_SeparatorDark
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As System.Drawing.Color
        Get
            Return m_SeparatorLight
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientBegin() As System.Drawing.Color
        Get
            Return m_StatusStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd() As System.Drawing.Color
        Get
            Return m_StatusStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder() As System.Drawing.Color
        Get
            Return m_ToolStripBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As System.Drawing.Color
        Get
            Return m_ToolStripContentPanelGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As System.Drawing.Color
        Get
            Return m_ToolStripContentPanelGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Returns the untinted drop-down background.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
        Get
            Return m_ToolStripDropDownBackground
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientBegin() As System.Drawing.Color
        Get
            Return m_ToolStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As System.Drawing.Color
        Get
            Return m_ToolStripGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Matches ImageMarginGradientMiddle by literal.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientMiddle() As System.Drawing.Color
        Get
            Return m_ToolStripGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As System.Drawing.Color
        Get
            Return m_ToolStripPanelGradientBegin
        End Get
    End Property

    ''' <summary>
    ''' Each getter only reads a field, so repeated reads during painting always return the same
    ''' colour for a given instance.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As System.Drawing.Color
        Get
            Return m_ToolStripPanelGradientEnd
        End Get
    End Property
#End Region

End Class
