' Replacement for the DevComponents DotNetBar library: enums, event arguments and look settings.
' Look settings are kept as plain values; they do not change the picture.

Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Metro
        StyleManagerControlled
    End Enum

    Public Enum eStyle
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2007VistaGlass
        Office2010Silver
        Office2010Blue
        Office2010Black
        Windows7Blue
    End Enum

    Public Enum eCornerType
        Inherit
        Square
        Rounded
    End Enum

    Public Enum eBorderType
        None
        SingleLine
        RaisedInner
    End Enum

    <Flags()> _
    Public Enum eBorderSide
        None = 0
        Left = 1
        Right = 2
        Top = 4
        Bottom = 8
        All = 15
    End Enum

    Public Enum eStyleBorderType
        None
        Solid
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
    End Enum

    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum

    Public Enum eButtonStyle
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum

    Public Enum eButtonTextAlignment
        Center
        Left
        Right
    End Enum

    Public Enum eButtonColor
        None
        BlueWithBackground
        OrangeWithBackground
        Office2007WithBackground
        BlueOrb
        Magenta
    End Enum

    Public Enum eImagePosition
        Left
        Right
        Top
    End Enum

    Public Enum eHotTrackingStyle
        [Default]
        Image
    End Enum

    Public Enum eItemAlignment
        Near
        Far
    End Enum

    Public Enum eVerticalItemsAlignment
        Top
        Middle
        Near = Top
    End Enum

    Public Enum eMenuVisibility
        VisibleAlways
    End Enum

    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

    Public Enum eLayoutType
        Toolbar
        DockContainer
    End Enum

    Public Enum eGrabHandleStyle
        None
        Caption
        ResizeHandle
        Office2003
    End Enum

    Public Enum eDockSide
        None
        Top
    End Enum

    Public Enum eBarState
        Docked
        Floating
        AutoHide
    End Enum

    Public Enum eBackgroundImagePosition
        Stretch
        Tile
    End Enum

    Public Enum eSplitterStyle
        [Default]
        Office2007
    End Enum

    Public Enum eTabLayoutType
        FitContainer
        FixedWithNavigationBox
        MultiLineWithNavigationBox
    End Enum

    Public Enum eTabStripAlignment
        Top
        Bottom
    End Enum

    Public Enum eTabStripStyle
        Flat
        VS2005
        OneNote
        Office2007Document
        Office2007Dock
    End Enum

    Public Enum eTabCloseButtonPosition
        Left
        Right
    End Enum

    Public Enum eTooltipColor
        [Default]
        System
        Yellow
        Gray
        Office2003
    End Enum

    Public Enum eWatermarkBehavior
        HideNonFocus
        HideNonEmpty
    End Enum

    Public Enum eWizardButtonState
        Auto
        [True]
        [False]
    End Enum

    Public Enum eWizardStyle
        [Default]
        Office2007
    End Enum

    Public Enum eColorSchemePart
        None
        BarBackground
        BarBackground2
        BarDockedBackground
        BarDockedBorder
        BarDockedText
        ButtonPressedBackground
        ButtonPressedBorder
        DockSiteBackColor
        DockSiteBackground
        ItemHotBackground
        ItemHotBackground2
        ItemHotBorder
        ItemHotText
        ItemPressedBackground
        ItemPressedBackground2
        ItemPressedBorder
        ItemPressedText
        ItemText
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum

    ''' <summary>Keyboard shortcuts; each value is the matching Keys combination.</summary>
    Public Enum eShortcut
        None = 0
        F1 = Keys.F1
        F5 = Keys.F5
        F8 = Keys.F8
        F9 = Keys.F9
        F10 = Keys.F10
        Ins = Keys.Insert
        Del = Keys.Delete
        ShiftF8 = Keys.Shift Or Keys.F8
        CtrlShift = Keys.Control Or Keys.Shift
        CtrlShiftF8 = Keys.Control Or Keys.Shift Or Keys.F8
        CtrlA = Keys.Control Or Keys.A
        CtrlC = Keys.Control Or Keys.C
        CtrlD = Keys.Control Or Keys.D
        CtrlF = Keys.Control Or Keys.F
        CtrlH = Keys.Control Or Keys.H
        CtrlN = Keys.Control Or Keys.N
        CtrlO = Keys.Control Or Keys.O
        CtrlP = Keys.Control Or Keys.P
        CtrlV = Keys.Control Or Keys.V
        CtrlX = Keys.Control Or Keys.X
        CtrlY = Keys.Control Or Keys.Y
        CtrlZ = Keys.Control Or Keys.Z
    End Enum

    ''' <summary>List of shortcuts of an item or of a manager.</summary>
    Public Class ShortcutsCollection
        Inherits List(Of eShortcut)
    End Class

    ''' <summary>A colour given either directly or by a colour scheme part.</summary>
    Public Class ColorEx
        Public Property Color As Color = Color.Empty
        Public Property ColorSchemePart As eColorSchemePart = eColorSchemePart.None
    End Class

    ''' <summary>Look of a box element (background, border, padding, text).</summary>
    Public Class ElementStyle
        Inherits Component
        Public Property Name As String = ""
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property CornerDiameter As Integer
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderBottomColor As Color = Color.Empty
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property TextColor As Color = Color.Empty
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
    End Class

    ''' <summary>Element styles of a tree or panel, by name.</summary>
    Public Class ElementStyleCollection
        Inherits List(Of ElementStyle)
    End Class

    ''' <summary>Look of a panel or of its title.</summary>
    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property BackColor1 As New ColorEx
        Public Property BackColor2 As New ColorEx
        Public Property BorderColor As New ColorEx
        Public Property ForeColor As New ColorEx
        Public Property Border As eBorderType
        Public Property BorderSide As eBorderSide = eBorderSide.All
        Public Property BorderWidth As Integer = 1
        Public Property GradientAngle As Integer
        Public Property MarginLeft As Integer
        Public Property BackgroundImagePosition As eBackgroundImagePosition
    End Class

    ''' <summary>One stop of a colour blend.</summary>
    Public Class BackgroundColorBlend
        Public Property Color As Color
        Public Property Position As Single
        Public Sub New()
        End Sub
        Public Sub New(color As Color, position As Single)
            Me.Color = color
            Me.Position = position
        End Sub
    End Class

    Public Class BackgroundColorBlendCollection
        Inherits List(Of BackgroundColorBlend)
    End Class

    ''' <summary>Colours of bars, items and tabs.</summary>
    Public Class ColorScheme
        Public Property BarBackground As Color
        Public Property BarBackground2 As Color
        Public Property ExplorerBarBackground As Color
        Public Property ExplorerBarBackground2 As Color
        Public Property ItemBackground As Color
        Public Property ItemBackground2 As Color
        Public Property ItemCheckedBackground As Color
        Public Property ItemCheckedBackground2 As Color
        Public Property ItemHotBackground As Color
        Public Property ItemHotBackground2 As Color
        Public Property ItemPressedBackground As Color
        Public Property MenuBarBackground As Color
        Public Property MenuBarBackground2 As Color
        Public Property TabBackground2 As Color
        Public Property TabItemHotBackground2 As Color
        Public Property TabItemHotBorder As Color
        Public Property TabPanelBackground2 As Color
        Public Property TabPanelBorder As Color
        Public ReadOnly Property TabItemBackgroundColorBlend As New BackgroundColorBlendCollection
        Public ReadOnly Property TabItemHotBackgroundColorBlend As New BackgroundColorBlendCollection
        Public ReadOnly Property TabItemSelectedBackgroundColorBlend As New BackgroundColorBlendCollection
    End Class

    ''' <summary>Shape of a button with rounded corners.</summary>
    Public Class RoundRectangleShapeDescriptor
        Public Property CornerSize As Integer
        Public Sub New()
        End Sub
        Public Sub New(cornerSize As Integer)
            Me.CornerSize = cornerSize
        End Sub
    End Class

    ' ---------------------------------------------------------------- event arguments

    Public Class DockTabChangeEventArgs
        Inherits EventArgs
        ''' <summary>True keeps the former tab selected (unless the handler selected another one).</summary>
        Public Property Cancel As Boolean
        Public ReadOnly Property OldTab As DockContainerItem
        Public ReadOnly Property NewTab As DockContainerItem
        Public Sub New(oldTab As DockContainerItem, newTab As DockContainerItem)
            Me.OldTab = oldTab
            Me.NewTab = newTab
        End Sub
    End Class
    Public Delegate Sub DockTabChangeEventHandler(sender As Object, e As DockTabChangeEventArgs)

    Public Class DockTabClosingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public Property RemoveDockTab As Boolean
        Public ReadOnly Property DockContainerItem As DockContainerItem
        Public Sub New(item As DockContainerItem)
            DockContainerItem = item
        End Sub
    End Class
    Public Delegate Sub DockTabClosingEventHandler(sender As Object, e As DockTabClosingEventArgs)

    Public Class BarClosingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public ReadOnly Property Bar As Bar
        Public Sub New(bar As Bar)
            Me.Bar = bar
        End Sub
    End Class
    Public Delegate Sub BarClosingEventHandler(sender As Object, e As BarClosingEventArgs)

    Public Class TabStripTabChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldTab As TabItem
        Public ReadOnly Property NewTab As TabItem
        Public Sub New(oldTab As TabItem, newTab As TabItem)
            Me.OldTab = oldTab
            Me.NewTab = newTab
        End Sub
    End Class

    Public Class TabStripTabChangingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public ReadOnly Property OldTab As TabItem
        Public ReadOnly Property NewTab As TabItem
        Public Sub New(oldTab As TabItem, newTab As TabItem)
            Me.OldTab = oldTab
            Me.NewTab = newTab
        End Sub
    End Class

    Public Class WizardCancelPageChangeEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public Property NewPage As WizardPage
        Public ReadOnly Property OldPage As WizardPage
        Public Sub New(oldPage As WizardPage, newPage As WizardPage)
            Me.OldPage = oldPage
            Me.NewPage = newPage
        End Sub
    End Class
    Public Delegate Sub WizardCancelPageChangeEventHandler(sender As Object, e As WizardCancelPageChangeEventArgs)

    Public Class SuperTooltipEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public ReadOnly Property Source As Object
        Public Property TooltipInfo As SuperTooltipInfo
        Public Property Location As Point
        Public Sub New(source As Object, info As SuperTooltipInfo, location As Point)
            Me.Source = source
            TooltipInfo = info
            Me.Location = location
        End Sub
    End Class
    Public Delegate Sub SuperTooltipEventHandler(sender As Object, e As SuperTooltipEventArgs)

    Public Class PanelChangingEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public ReadOnly Property OldPanel As NavigationPanePanel
        Public ReadOnly Property NewPanel As NavigationPanePanel
        Public Sub New(oldPanel As NavigationPanePanel, newPanel As NavigationPanePanel)
            Me.OldPanel = oldPanel
            Me.NewPanel = newPanel
        End Sub
    End Class
    Public Delegate Sub PanelChangingEventHandler(sender As Object, e As PanelChangingEventArgs)

    Public Class MarkupLinkClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property HRef As String
        Public Sub New(name As String, href As String)
            Me.Name = name
            Me.HRef = href
        End Sub
    End Class
    Public Delegate Sub MarkupLinkClickEventHandler(sender As Object, e As MarkupLinkClickEventArgs)

    Public Class ColorPreviewEventArgs
        Inherits EventArgs
        Public ReadOnly Property Color As Color
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
    End Class
    Public Delegate Sub ColorPreviewEventHandler(sender As Object, e As ColorPreviewEventArgs)

    ''' <summary>Raised by a text box item when its text changes; the handlers take only the sender.</summary>
    Public Delegate Sub TextBoxItemChangeEventHandler(sender As Object)

End Namespace
