' Renders tool strips with a professional renderer whose color table is a
' ColorWheelProfessionalTable, passed to the base constructor and also kept in a WithEvents field.
' Hue and stretch settings pass straight through to that table. When the table raises Changed, the
' renderer rebuilds its cached pens and BiColor button colors and then raises its own Changed.
' Selected drop-down and context menu items are painted with a semi-transparent rounded gradient,
' while all other menu items use the base rendering.
Imports System.Drawing.Drawing2D

Public Class ColorWheelToolStripRenderer
    Inherits Windows.Forms.ToolStripProfessionalRenderer

    Public Event Changed()

    ''' <summary>
    ''' Declared WithEvents so that every Changed event from the table refreshes the cached drawing
    ''' objects.
    ''' </summary>
    WithEvents m_Table As ColorWheelProfessionalTable

    ''' <summary>
    ''' Cached pens, recreated together by RefreshPens whenever the table changes.
    ''' </summary>
    Dim m_SeparatorLightPen As Pen
    Dim m_SeparatorDarkPen As Pen
    Dim m_ToolStripBorderPen As Pen
    Dim m_MenuBorderPen As Pen
    Dim m_MenuItemBorderPen As Pen
    ''' <summary>
    ''' Gradient pairs that ButtonColors returns for each mouse state.
    ''' </summary>
    Dim m_MouseNormalColors As BiColor
    Dim m_MouseHooveredColors As BiColor
    Dim m_MouseSelectedColors As BiColor
    Dim m_MouseSelectedHooveredColors As BiColor
    Dim m_MouseDownColors As BiColor

    Public Sub New(ByVal Table As ColorWheelProfessionalTable)
        MyBase.New(Table)
        m_Table = Table
        ' The caches must be filled here, before any pen property or ButtonColors can be read.
        RefreshPens()
    End Sub

    Property ControlHue() As Double
        Get
            Return m_Table.ControlHue
        End Get
        Set(ByVal Value As Double)
            m_Table.ControlHue = Value
        End Set
    End Property

    Property StretchFactor() As Decimal
        Get
            Return m_Table.StretchFactor
        End Get
        Set(ByVal Value As Decimal)
            m_Table.StretchFactor = Value
        End Set
    End Property

    ReadOnly Property BaseTable() As ProfessionalColorTable
        Get
            Return m_Table.BaseTable
        End Get
    End Property

    ''' <summary>
    ''' Forwards both values to the table in a single call; any Changed notification comes back
    ''' through m_Table_Changed.
    ''' </summary>
    Public Sub SetHueAndStretchFactor( _
            ByVal ControlHue As Double, ByVal StretchFactor As Decimal)
        m_Table.SetHueAndStretchFactor(ControlHue, StretchFactor)
    End Sub

    ReadOnly Property SeparatorLightPen() As Pen
        Get
            Return m_SeparatorLightPen
        End Get
    End Property

    ReadOnly Property SeparatorDarkPen() As Pen
        Get
            Return m_SeparatorDarkPen
        End Get
    End Property

    ReadOnly Property ToolStripBorderPen() As Pen
        Get
            Return m_ToolStripBorderPen
        End Get
    End Property

    ReadOnly Property MenuBorderPen() As Pen
        Get
            Return m_MenuBorderPen
        End Get
    End Property

    ReadOnly Property MenuItemBorderPen() As Pen
        Get
            Return m_MenuItemBorderPen
        End Get
    End Property

    ReadOnly Property ControlBackColor() As Color
        Get
            Return m_Table.ToolStripGradientMiddle
        End Get
    End Property

    Private Sub m_Table_Changed() Handles m_Table.Changed
        ' Pens are rebuilt before Changed is raised, so listeners already read the new colors.
        RefreshPens()
        RaiseEvent Changed()
    End Sub

    Private Sub RefreshPens()
        m_SeparatorLightPen = New Pen(m_Table.SeparatorLight)
        m_SeparatorDarkPen = New Pen(m_Table.SeparatorDark)
        m_ToolStripBorderPen = New Pen(m_Table.ToolStripBorder)
        m_MenuBorderPen = New Pen(m_Table.MenuBorder)
        m_MenuItemBorderPen = New Pen(m_Table.MenuItemBorder)
        ' Alpha 0 makes the normal-state pair fully transparent, so buttons that are neither
        ' hovered nor selected show whatever lies behind them.
        m_MouseNormalColors = New BiColor( _
            Color.FromArgb(0, m_Table.ToolStripGradientMiddle), Color.FromArgb(0, m_Table.ToolStripGradientEnd) _
            )
        m_MouseHooveredColors = New BiColor(m_Table.ButtonSelectedGradientBegin, m_Table.ButtonSelectedGradientEnd)
        m_MouseSelectedColors = New BiColor(m_Table.ButtonCheckedGradientBegin, m_Table.ButtonCheckedGradientEnd)
        ' The selected-and-hovered pair is built from the checked and selected colors through
        ' SharedFunctions.MidColor, pairing begin colors with begin colors and end colors with end
        ' colors.
        m_MouseSelectedHooveredColors = New BiColor( _
            SharedFunctions.MidColor( _
                m_Table.ButtonCheckedGradientBegin, _
                m_Table.ButtonSelectedGradientBegin _
                ), _
            SharedFunctions.MidColor( _
                m_Table.ButtonCheckedGradientEnd, _
                m_Table.ButtonSelectedGradientEnd _
                ) _
            )
        m_MouseDownColors = New BiColor(m_Table.ButtonPressedGradientBegin, m_Table.ButtonPressedGradientEnd)

    End Sub

    ''' <summary>
    ''' Picks a pair by priority: a pressed mouse wins over everything, then hover, then selection.
    ''' For example, not pressed, hovered and selected returns the selected-hovered pair.
    ''' </summary>
    Function ButtonColors(ByVal MouseDown As Boolean, ByVal Hoovered As Boolean, ByVal Selected As Boolean) As BiColor
        If MouseDown Then
            Return m_MouseDownColors
        End If
        If Hoovered Then
            If Selected Then
                Return m_MouseSelectedHooveredColors
            Else
                Return m_MouseHooveredColors
            End If
        Else
            If Selected Then
                Return m_MouseSelectedColors
            Else
                Return m_MouseNormalColors
            End If
        End If
    End Function

    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        ' Only selected items get the custom background, and only when the strip's type is exactly
        ' ContextMenuStrip or the item has an owner item. Selected top-level items of a menu bar
        ' go to the base renderer.
        If (e.ToolStrip.GetType Is GetType(ContextMenuStrip) OrElse e.Item.OwnerItem IsNot Nothing) AndAlso _
            e.Item.Selected Then
            Using rp As GraphicsPath = SharedFunctions.GetRoundPath(2, 1, e.Item.Width - 4, e.Item.Height - 2, 3)
                ' A vertical gradient over the item's height at alpha 150, so the menu background
                ' partly shows through.
                Dim bckBrush As Brush = New Drawing2D.LinearGradientBrush(New Point(0, 2), _
                    New Point(0, e.Item.Height - 2), _
                    Color.FromArgb(150, m_Table.MenuItemPressedGradientBegin), Color.FromArgb(150, m_Table.MenuItemPressedGradientEnd))
                Try
                    e.Graphics.FillPath(bckBrush, rp)
                Finally
                    If bckBrush IsNot Nothing Then
                        bckBrush.Dispose()
                    End If
                End Try

                ' The border uses the same alpha 150, so it blends with the background like the
                ' fill does.
                Dim brdPen As Pen = New Pen(Color.FromArgb(150, m_Table.MenuItemBorder))
                Try
                    e.Graphics.DrawPath(brdPen, rp)
                Finally
                    If brdPen IsNot Nothing Then
                        brdPen.Dispose()
                    End If
                End Try


            End Using
        Else
            MyBase.OnRenderMenuItemBackground(e)
        End If
    End Sub


End Class
