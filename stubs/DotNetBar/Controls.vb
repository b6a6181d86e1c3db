' Stand-in for DevComponents DotNetBar (not served): the forms, buttons, labels, panels, alert balloon,
' ribbon and colour schemes that the verifier uses, as plain WinForms controls. Style settings are
' stored, not rendered.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        BarBackground
        BarBackground2
        BarDockedBorder
        GalleryItemText
    End Enum
    Public Enum eBorderType
        None
        SingleLine
        Etched
    End Enum
    Public Enum eStyleBorderType
        None
        Solid
    End Enum
    Public Enum eCornerType
        Square
        Rounded
    End Enum
    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum
    Public Enum eDotNetBarStyle
        Office2007
    End Enum
    Public Enum eButtonColor
        OrangeWithBackground
        BlueWithBackground
    End Enum
    Public Enum eAlertAnimation
        None
        BottomToTop
    End Enum
    Public Enum eColorScheme
        Blue
        Silver
        Black
        VistaGlass
    End Enum

    Public Class Office2007Form
        Inherits Form

        ''' <summary>Gives every open form the colours of the scheme.</summary>
        Public Shared Sub ApplyColorScheme(ByVal scheme As eColorScheme)
            Dim back As Color = {Color.AliceBlue, Color.WhiteSmoke, Color.DimGray, Color.Honeydew}(scheme)
            Dim fore As Color = If(scheme = eColorScheme.Black, Color.White, Color.Black)
            For Each f As Form In Application.OpenForms
                f.BackColor = back
                f.ForeColor = fore
            Next
        End Sub
    End Class

    Public Class Office2007RibbonForm
        Inherits Office2007Form
    End Class

    Public Class ButtonX
        Inherits Button
        Public Property ColorTable As eButtonColor
    End Class

    Public Class LabelX
        Inherits Label
    End Class

    Public Class ColorPart
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    ''' <summary>Style values of a panel, kept as set.</summary>
    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public ReadOnly Property BackColor1 As New ColorPart
        Public ReadOnly Property BackColor2 As New ColorPart
        Public ReadOnly Property BorderColor As New ColorPart
        Public ReadOnly Property ForeColor As New ColorPart
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property TextColorSchemePart As eColorSchemePart
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property BorderTopWidth As Integer
        Public Property CornerDiameter As Integer
        Public Property CornerType As eCornerType
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
    End Class

    ''' <summary>A panel that draws its Text at the top left.</summary>
    Public Class PanelEx
        Inherits Panel
        Public Property CanvasColor As Color
        Public ReadOnly Property Style As New ItemStyle

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Text is always drawn at the top left, whatever Style.Alignment or Style.TextAlignment
        ''' hold, unlike the real PanelEx, which places its text by those style settings.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            TextRenderer.DrawText(e.Graphics, Text, Font, New Point(4, 4), ForeColor)
        End Sub
    End Class

    ''' <summary>Popup that closes itself AutoCloseTimeOut seconds after it is shown when AutoClose is set.</summary>
    Public Class Balloon
        Inherits Form
        Private WithEvents closetimer As New Timer
        Public Property AutoClose As Boolean
        Public Property AutoCloseTimeOut As Integer
        ''' <summary>
        ''' AlertAnimation and AlertAnimationDuration are stored but never read, so the balloon
        ''' appears at once without sliding in, unlike the real Balloon, which animates as these
        ''' settings say.
        ''' </summary>
        Public Property AlertAnimation As eAlertAnimation
        Public Property AlertAnimationDuration As Integer

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            TopMost = True
        End Sub

        ''' <summary>
        ''' The activate argument is ignored, and Form.Show activates the balloon even when False is
        ''' passed, unlike the real Balloon, which can be shown without taking focus.
        ''' </summary>
        Public Overloads Sub Show(ByVal activate As Boolean)
            Show()
            If AutoClose Then
                closetimer.Interval = Math.Max(1, AutoCloseTimeOut) * 1000
                closetimer.Start()
            End If
        End Sub

        Private Sub closetimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closetimer.Tick
            closetimer.Stop()
            Close()
        End Sub
    End Class

    ''' <summary>A ribbon: a row of tab headers over the button page of the selected tab.</summary>
    Public Class RibbonControl
        Inherits Panel
        Private ReadOnly header As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        Friend ReadOnly Tabs As New List(Of RibbonTabItem)

        Public Sub New()
            Controls.Add(header)
        End Sub

        Public Sub AddTab(ByVal tab As RibbonTabItem)
            Tabs.Add(tab)
            tab.Ribbon = Me
            header.Controls.Add(tab.Header)
            Controls.Add(tab.Page)
            tab.Page.BringToFront()
        End Sub
    End Class

    ''' <summary>One tab of a ribbon: a header that hides, shows and selects, and a page of ButtonItems.</summary>
    Public Class RibbonTabItem
        Inherits Component
        Friend Ribbon As RibbonControl
        Friend ReadOnly Header As New RadioButton With {.Appearance = Appearance.Button, .AutoSize = True}
        Public ReadOnly Property Page As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .Visible = False}
        Private m_visible As Boolean = True

        Public Sub New()
            AddHandler Header.Click, Sub() [Select]()
        End Sub

        Public Property Text As String
            Get
                Return Header.Text
            End Get
            Set(ByVal value As String)
                Header.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
                Header.Visible = value
                If Not value Then Page.Visible = False
            End Set
        End Property

        Public Sub [Select]()
            For Each tab As RibbonTabItem In Ribbon.Tabs
                tab.Page.Visible = tab Is Me
                tab.Header.Checked = tab Is Me
            Next
        End Sub
    End Class

    Public Class ButtonItem
        Inherits ToolStripButton
    End Class

    ''' <summary>The application button; its drop-down holds the recent files.</summary>
    Public Class Office2007StartButton
        Inherits ToolStripDropDownButton
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>A panel that draws its Text as a caption.</summary>
    Public Class GroupPanel
        Inherits PanelEx
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property StyleMouseDown As New ItemStyle
        Public ReadOnly Property StyleMouseOver As New ItemStyle
    End Class

    Public Class ElementStyle
        Public Property [Class] As String
    End Class

    Public Class TextBoxX
        Inherits TextBox
        Public ReadOnly Property Border As New ElementStyle
    End Class

End Namespace
