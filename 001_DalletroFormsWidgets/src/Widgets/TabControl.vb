' Combines a TabBar strip of page buttons with a PageSwitcher that holds the pages, stacking the
' bar above the switcher and drawing a page background behind them. Assigning PageSwitcher
' subscribes to its active-page changes and hands the same switcher to the bar, which then builds
' one button per page. Layout, hit testing and painting handle these two children directly: the
' switcher gets mouse hits and the bar is painted last. The ButtonsStyle stored here is what the
' bar and its buttons read when measuring.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Widgets
<ToolboxBitmap(GetType(ToolboxImages), "tabcontrol-icon.png"), _
 Designer(GetType(TabControlDesigner))> _
Public Class TabControl
    Inherits ContainerBase

    Public Sub New()
        ' The bar is created and added here. No switcher exists yet, so the bar has no pages until
        ' PageSwitcher is assigned.
        oButtonBar = New TabBar
        Add(oButtonBar)
        oButtonBar.PageSwitcher = oPageSwitcher
    End Sub

    ''' <summary>
    ''' Only the previously active page's button is repainted here.
    ''' </summary>
    Protected Sub OnActivePageChanged(ByVal oOldPage As TabPage, ByVal oNewPage As TabPage)
        oButtonBar.InvalidateButtonForPage(oOldPage)
    End Sub

    Protected oButtonBar As TabBar
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ButtonBar() As TabBar
        Get
            Return oButtonBar
        End Get
    End Property

    ''' <summary>
    ''' Defaults to VisualStudioStyle, so buttons are 24 pixels tall unless the style is changed.
    ''' </summary>
    Protected oButtonsStyle As TabButtonStyle = TabButtonStyle.VisualStudioStyle
    Public Property ButtonsStyle() As TabButtonStyle
        Get
            Return oButtonsStyle
        End Get
        Set(ByVal value As TabButtonStyle)
            ' The bar is laid out again because each TabButton's preferred size depends on this
            ' style. Assigning the same value does nothing.
            If oButtonsStyle <> value Then
                oButtonsStyle = value
                oButtonBar.Layout()
            End If
        End Set
    End Property


    Protected oPageSwitcher As PageSwitcher
    Public Property PageSwitcher() As PageSwitcher
        Get
            Return oPageSwitcher
        End Get
        Set(ByVal value As PageSwitcher)
            ' The old switcher's handler is removed first, so that switcher no longer repaints
            ' buttons here. Assigning Nothing only unsubscribes; the bar keeps its current
            ' switcher.
            If oPageSwitcher IsNot Nothing Then
                RemoveHandler oPageSwitcher.ActivePageChanged, AddressOf OnActivePageChanged
            End If
            oPageSwitcher = value
            If value IsNot Nothing Then
                AddHandler oPageSwitcher.ActivePageChanged, AddressOf OnActivePageChanged
                oButtonBar.PageSwitcher = oPageSwitcher
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(200, 150)
        End Get
    End Property

    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        CalculateBounds()
        If oPageSwitcher IsNot Nothing AndAlso oButtonBar IsNot Nothing Then
            ' The bar takes the full inner width and 21 pixels of height. The switcher starts 19
            ' pixels down and is 19 pixels shorter than the inner area. With an inner size of 200
            ' by 150 the switcher is 131 pixels tall, ends at the inner bottom edge and overlaps
            ' the bar's last rows.
            oButtonBar.SetBoundsCore(oMargin.Left, oMargin.Top, oBoundsWithoutMargins.Width, 21, BoundsSpecified.All)
            oPageSwitcher.SetBoundsCore(oMargin.Left, oMargin.Top + 20 - 1, _
            oBoundsWithoutMargins.Width, oBoundsWithoutMargins.Height + 1 - 20, BoundsSpecified.All)
        End If

    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        ' Draws nothing until a page switcher is set, since its Size is read here.
        If oPageSwitcher Is Nothing Then Exit Sub
        ' The background rectangle starts 20 pixels below the inner top and takes the switcher's
        ' size, so it lines up with the page area rather than the bar.
        Dim rCP As New Rectangle(New Point(oBoundsWithoutMargins.Left, oBoundsWithoutMargins.Top + 20), oPageSwitcher.Size)
        e.Renderer.DrawTabPageBackground(e.Graphics, rCP, CBool(IsInheritedEnabled))
    End Sub

    Protected Friend Overrides Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
        ' Inside the control, points over the switcher resolve to its deepest child. Everything
        ' else, including the button bar, resolves to the control itself.
        If BoundsInSurface.Contains(iX, iY) Then
            If oPageSwitcher IsNot Nothing Then
                If oPageSwitcher.GetHitTest(New Point(iX, iY)) Then
                    Return oPageSwitcher.GetWidgetAtInclude(iX, iY)
                Else
                    Return Me
                End If
            Else
                Return Me
            End If
        End If
        Return Nothing
    End Function

    Protected Friend Overrides Sub OnPaint(ByVal e As PaintWidgetArgs)
        ' While layout is suspended nothing is painted.
        If bLayoutSuspended Then Exit Sub


        ' The incoming clip is saved so it can be restored after this control narrows it to its
        ' own bounds.
        Dim oCR As RectangleF = e.Graphics.ClipBounds
        e.Graphics.SetClip(Bounds, CombineMode.Intersect)
        Dim oTransform As Matrix = e.Graphics.Transform

        ' Deferred layout runs here on the first paint after a layout request, before anything is
        ' drawn.
        If bLayoutNeeded Then
            bLayoutNeeded = False
            InternalLayout(e.Graphics)
        End If


        OnDrawBackground(e)

        ' Skipped without a page switcher. The switcher is painted before the bar, so the bar covers
        ' their one-pixel overlap. In design mode both are painted even when hidden.
        If oPageSwitcher IsNot Nothing AndAlso (DesignMode Or oPageSwitcher.Visible) Then
            oTransform = e.Graphics.Transform
            ' Children use coordinates relative to this control. The origin is shifted by the
            ' control's position, then restored before the next child.
            e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)
            ' A child is painted only when it meets the paint clip rectangle.
            If e.ClipRectangle.IntersectsWith(oPageSwitcher.BoundsInSurface) Then
                oPageSwitcher.OnPaint(e)
            End If
            e.Graphics.Transform = oTransform
        End If

        If DesignMode Or oButtonBar.Visible Then
            oTransform = e.Graphics.Transform
            e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)
            If e.ClipRectangle.IntersectsWith(oButtonBar.BoundsInSurface) Then
                oButtonBar.OnPaint(e)
            End If
            e.Graphics.Transform = oTransform
        End If


        OnDrawForeground(e)

        DrawDesignerAdornments(e.Graphics)
        ' Restoring the saved clip keeps the narrowed clip from affecting widgets painted later on
        ' the same Graphics.
        e.Graphics.SetClip(oCR, CombineMode.Replace)
    End Sub

End Class

End Namespace
