' A button that owns an optional ApplicationMenu, opens it on a left mouse press or on
' QuickActivate, and repaints when the menu closes. Hit testing is circular rather than
' rectangular: it uses a 20 px radius around a point 20 px in from the top-left corner of the
' bounds. Assigning a menu moves the Closed subscription from the old menu to the new one and
' links the new menu back to this button. The renderer paints the background, and the foreground
' draws nothing.
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Widgets
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents the the button in a ribbon to the left of the first tab
    ''' </summary>
    ''' <remarks></remarks>
    <Designer(GetType(Design.ApplicationButtonDesigner))> _
    Public Class ApplicationButton
        Inherits Button

        ''' <summary>
        ''' The <see cref="ApplicationMenu">ApplicationMenu</see>
        ''' </summary>
        ''' <remarks></remarks>
        Dim oMenu As ApplicationMenu

        ''' <summary>
        ''' Returns true is there is a popup attached to the button and the popup is open
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property IsPopupShown() As Boolean
            Get
                ' With no menu assigned this is False, so the base popup logic never sees an open
                ' popup.
                Return Not oMenu Is Nothing AndAlso oMenu.IsShown
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets an ApplicationMenu to play the role of this buttons' popup
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ApplicationMenu() As ApplicationMenu
            Get
                Return oMenu
            End Get
            Set(ByVal value As ApplicationMenu)
                ' Reassigning the same menu returns early, so the Closed handler is never attached
                ' twice.
                If oMenu Is value Then
                    Return
                End If
                If Not oMenu Is Nothing Then
                    ' The old menu is detached first, so its later closing no longer repaints this
                    ' button.
                    RemoveHandler oMenu.Closed, AddressOf OnPopupClosed
                End If
                oMenu = value

                If Not oMenu Is Nothing Then
                    AddHandler oMenu.Closed, AddressOf OnPopupClosed
                    ' Links the menu back to this button through SetRelatedWidget.
                    oMenu.SetRelatedWidget(Me)
                End If
            End Set
        End Property

        Private Sub OnPopupClosed(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Repaints so the button is drawn again once its menu has closed.
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Gets a value indicating if this widget can get focus
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property CanFocus() As Boolean
            Get
                ' The button never takes keyboard focus; it is reached through the mouse or
                ' QuickActivate.
                Return False
            End Get
        End Property

        Private Function IsPointInRange(ByVal oPoint As System.Drawing.Point, ByVal oCentre As System.Drawing.Point, ByVal iRadius As Integer) As Object

            ' The comparison is strict, so points exactly on the circle miss. With centre (20,20)
            ' and radius 20, (32,36) gives 144+256=400, which misses, while (32,35) gives 369,
            ' which hits.
            Return ((oPoint.X - oCentre.X) * (oPoint.X - oCentre.X)) + ((oPoint.Y - oCentre.Y) * (oPoint.Y - oCentre.Y)) < iRadius * iRadius
        End Function

        ''' <see cref="WidgetBase.GetHitTestTranslated">GetHitTestTranslated</see>
        ''' <remarks></remarks>
        Protected Friend Overrides Function GetHitTestTranslated(ByVal oPt As System.Drawing.Point) As Boolean
            ' Both operands of And are evaluated. A point outside the circle, or a hidden button,
            ' reaches the end of the function and yields False.
            If IsPointInRange(oPt, New Point(Me.oBounds.Left + 20, Me.oBounds.Top + 20), 20) And Me.Visible Then
                ' A disabled button rejects hits at run time, but in design mode it still accepts
                ' them.
                If (Not Me.DesignMode AndAlso Not Me.Enabled) Then
                    Return False
                Else
                    Return True
                End If
            End If
        End Function

        ''' <see cref="WidgetBase.QuickActivate">QuickActivate</see>
        ''' <remarks></remarks>
        Public Overrides Sub QuickActivate()
            If Not oMenu Is Nothing Then
                ' The anchor is 3 px left of the button and 15 px above the bottom of its
                ' unmargined height. For a button at surface (5,4) that is 40 px high, the anchor
                ' is (2,29), which is then converted to screen coordinates.
                Me.oMenu.ShowPopup(Me.HostSurface.PointToScreen(New Point(Me.BoundsInSurface.Left - 3, Me.BoundsInSurface.Top + Me.oBoundsWithoutMargins.Height - 15)), Me.HostSurface.Handle, False, PopupProjection.None)
                Invalidate()
            End If
        End Sub

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' Antialiasing is on only for the renderer's background call and is set back to
            ' HighSpeed afterwards.
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Renderer.DrawApplicationButtonBackground(e.Graphics, Me)
            e.Graphics.SmoothingMode = SmoothingMode.HighSpeed
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        End Sub

        ''' <see cref="WidgetBase.OnMouseDown">OnMouseDown</see>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Base handling runs before the menu opens.
            MyBase.OnMouseDown(e)

            ' Only a left press on an enabled button opens the menu and changes the state.
            If Me.IsInheritedEnabled AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                If Not oMenu Is Nothing Then
                    Me.oMenu.ShowPopup(Me.HostSurface.PointToScreen(New Point(Me.BoundsInSurface.Left - 3, Me.BoundsInSurface.Top + Me.oBoundsWithoutMargins.Height - 15)), Me.HostSurface.Handle, False, PopupProjection.None)
                End If

                ' When bRaiseClickOnMouseDown is set, Click is raised at press time, after the
                ' menu has opened.
                If Me.bRaiseClickOnMouseDown Then
                    Me.PerformClick()
                End If

                ' Pressed is set last, after the menu has opened and any click has run.
                Me.OnStateChangedInternal(WidgetState.Pressed)
            End If
        End Sub

    End Class
End Namespace
