' A glyph button that opens its attached popup just below itself on a left press and repaints when
' that popup closes, so its look can track IsPopupShown. The Popup setter keeps the Closed
' subscription on the current popup only and links that popup back to this button.
Imports System.Drawing
Imports System.ComponentModel

Namespace Widgets
    Public Class QATOptionsButton
        Inherits GlyphButton

        Public Sub New(ByVal _Type As GlyphButtonType)
            MyBase.New(_Type)
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Private oPopup As Popup
        Public Property Popup() As Popup
            Get
                Return oPopup
            End Get
            Set(ByVal value As Popup)
                ' The Closed handler is removed from the old popup before the field is switched,
                ' so a detached popup can no longer repaint this button. Assigning the same popup
                ' again does nothing.
                If oPopup IsNot value Then
                    If Not oPopup Is Nothing Then
                        RemoveHandler oPopup.Closed, AddressOf PopupClosed
                    End If
                    oPopup = value
                    If Not oPopup Is Nothing Then
                        AddHandler oPopup.Closed, AddressOf PopupClosed
                        oPopup.SetRelatedWidget(Me)
                    End If
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property CanFocus() As Boolean
            Get
                Return False
            End Get
        End Property

        Private Sub PopupClosed(ByVal sender As Object, ByVal e As System.EventArgs)
            Invalidate()
        End Sub


        Public Overrides ReadOnly Property IsPopupShown() As Boolean
            Get
                Return (Not Popup Is Nothing AndAlso Popup.IsShown)
            End Get
        End Property

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Not oPopup Is Nothing Then
                    ' The point passed is the button's lower-left corner: its left edge and its
                    ' top plus its height without margins, mapped to screen coordinates through
                    ' the host surface.
                    Popup.ShowPopup(HostSurface.PointToScreen(New Point(BoundsInSurface.Left, BoundsInSurface.Top + oBoundsWithoutMargins.Height)), HostSurface.Handle, True, PopupProjection.Bottom)
                End If
            End If
        End Sub

#Region "Rendering"

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawQatOptionsButtonBackground(e.Graphics, Me)
        End Sub

#End Region

    End Class
End Namespace
