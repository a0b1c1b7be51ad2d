' Defines three widgets. Panel is a transparent, unpadded container that hands child placement to
' a DockLayout and draws a design-time grid and dashed border. PanelWithShadows is a Panel that
' fills its container by default, keeps 10 px of padding and lets the renderer draw its
' background. PictureBox draws a bitmap at its natural size with an optional drop shadow and
' border, reserving 10 px for the shadow during layout.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Toolkit
Imports Dalletro.Forms.Widgets.Layout
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Rendering
Imports System.Drawing.Design


Namespace Widgets

<Designer(GetType(DockPanelDesigner)), _
ToolboxBitmap(GetType(ToolboxImages), "panel-icon2.png")> _
Public Class Panel

#Region "Inherited"

    Inherits ContainerBase

#End Region

#Region "Members"

    ''' <summary>
    ''' Created with the panel and never replaced; it positions children inside the padded area on
    ''' each layout.
    ''' </summary>
    Protected oLayoutEngine As DockLayout = New DockLayout

#End Region

#Region "Properties"

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LayoutEngine() As DockLayout

        Get

            Return oLayoutEngine

        End Get

    End Property

#End Region

    Sub New()

        oBackColor = Color.Transparent

    End Sub

#Region "Methods"

    ''' <summary>
    ''' The engine gets the padded area relative to the panel's own corner; e.g. bounds at (50, 40)
    ''' with an inner area of (55, 45, 90×60) give (5, 5, 90×60).
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)

        ' Bounds are recalculated first so the padded rectangle is current before the layout
        ' engine reads it.
        Me.CalculateBounds()

        ' Perform the layout
        oLayoutEngine.Layout(Me, New Rectangle(oBoundsWithoutPadding.Left - oBounds.Left, oBoundsWithoutPadding.Top - oBounds.Top, _
                                               oBoundsWithoutPadding.Width, oBoundsWithoutPadding.Height))
        

    End Sub

    Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
        Get
            Return New Padding(0)
        End Get
    End Property

    ''' <summary>
    ''' Matches the transparent default set in the constructor, so the designer writes the color
    ''' only when it has been changed.
    ''' </summary>
    Protected Overrides Function ShouldSerializeBackColor() As Boolean

        Return (Me.oBackColor <> Color.Transparent)

    End Function

    Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean

        Get

            Return False

        End Get

    End Property

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)

        ' A transparent panel paints nothing of its own, leaving whatever is underneath visible.
        If Not oBackColor = Color.Transparent Then

            ' Clear the Panel's obounds
            Using oBackBrush As New SolidBrush(oBackColor)

                e.Graphics.FillRectangle(oBackBrush, oBounds)

            End Using


        End If

        If Me.DesignMode Then

            ' The 8×8 grid appears only at design time, drawn over the background.
            ControlPaint.DrawGrid(e.Graphics, oBounds, New Size(8, 8), SystemColors.Control)

        End If

    End Sub

    Protected Overrides Sub DrawDesignerAdornments(ByVal g As Graphics)

        MyBase.DrawDesignerAdornments(g)

        If Me.DesignMode Then

            ' The dashed border marks the panel's edges in the designer, where a transparent panel
            ' would otherwise be invisible.
            ControlPaint.DrawBorder(g, oBounds, Color.Black, ButtonBorderStyle.Dashed)

        End If

    End Sub

    Public Overrides ReadOnly Property CanFocus() As Boolean

        Get

            Return False

        End Get

    End Property

#End Region

End Class

<Widget(True)> _
Public Class PanelWithShadows

#Region "Inherited"

    Inherits Panel

#End Region

#Region "Properties"

    ''' <summary>
    ''' The default value Fill matches the constructor, so the designer writes Dock only when it
    ''' differs.
    ''' </summary>
    <Category("Layout"), _
    DefaultValue(GetType(DockStyle), "Fill")> _
    Public Overrides Property Dock() As DockStyle

        Get

            Return oDock

        End Get

        Set(ByVal Value As DockStyle)

            ' The container is laid out again only on a real change, and only when the panel is
            ' already inside one.
            If Not oDock = Value Then

                oDock = Value

                If Not oContainer Is Nothing Then

                    oContainer.Layout()

                End If

            End If

        End Set

    End Property

#End Region

#Region "Methods"

    Sub New()

        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' The renderer draws the default background first and the shadow background on top of it.
    ''' </summary>
    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)

        e.Renderer.DrawDefaultBackground(e.Graphics, Me)

        e.Renderer.DrawPanelWithShadowsBackground(e.Graphics, Me)

    End Sub

#End Region

End Class


<Widget(True), _
ToolboxBitmap(GetType(ToolboxImages), "picturebox.png")> _
Public Class PictureBox

    Inherits WidgetBase

#Region "Properties"

    <Category("Appearance"), _
    Bindable(True)> _
    Public Overrides Property Image() As Bitmap

        Get

            Return oImage

        End Get

        Set(ByVal Value As Bitmap)

            ' Only a different bitmap reference triggers PreferedSizeChanging; assigning the same
            ' object again does nothing.
            If Not Value Is oImage Then

                oImage = Value

                Me.PreferedSizeChanging()
                

            End If

        End Set

    End Property

    <DefaultValue(GetType(Boolean), "True")> _
    Public Property ShowShadow() As Boolean

        Get

            Return bShowShadow

        End Get

        Set(ByVal Value As Boolean)

            ' A change calls Layout because the shadow alters oImageBounds.
            If Not bShowShadow = Value Then

                bShowShadow = Value

                Me.Layout()


            End If

        End Set


    End Property

    Public Overrides ReadOnly Property CanFocus() As Boolean

        Get

            Return False

        End Get

    End Property

#End Region

#Region "Members"

    Dim bShowShadow As Boolean = True
    Dim oImageBounds As Rectangle

#End Region

#Region "Methods"

    ''' <summary>
    ''' The image bounds are the padded area, reduced by 10 px in each direction when a shadow is
    ''' shown to leave room for it; e.g. 100×80 becomes 90×70.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)

        MyBase.InternalLayout(g)

        oImageBounds = oBoundsWithoutPadding

        If bShowShadow Then

            oImageBounds.Width -= 10
            oImageBounds.Height -= 10

        End If


    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)

        If Not oImage Is Nothing Then

            ' The bitmap is drawn at its own pixel size from the padded top-left corner without
            ' scaling, so it may not match oImageBounds, which the shadow and border use.
            e.Graphics.DrawImage(oImage, _
                                 New Rectangle(oBoundsWithoutPadding.Left, _
                                               oBoundsWithoutPadding.Top, _
                                               oImage.Width, _
                                               oImage.Height))

        End If

        If bShowShadow Then

            Trendy.DrawDropShadow(e.Graphics, oImageBounds, 10, Color.FromArgb(50, 0, 0, 0))

        End If

        If bShowBorder Then

            e.Graphics.DrawRectangle(e.Renderer.GetBorderPen(), oImageBounds)

        End If

    End Sub

#End Region

End Class

End Namespace
