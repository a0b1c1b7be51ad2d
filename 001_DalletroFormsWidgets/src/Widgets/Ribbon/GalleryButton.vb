' A fixed-size button inside a Gallery. The renderer paints its background, its image is centred
' in the padded area, and releasing the mouse closes the enclosing popup after base handling. It
' has no text drawing of its own.
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents a button widget with a fixed size inside a <see cref="Gallery">Gallery</see>
    ''' </summary>
    ''' <remarks></remarks>
    <Designer(GetType(HighlightBorderDesigner))> _
    Public Class GalleryButton
        Inherits Button

        ''' <see cref="WidgetBase.DefaultSize">DefaultSize</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                ' Inside a Gallery this default is replaced, because Gallery.InternalLayout sets
                ' every non-fixed child to the gallery's ButtonSize, which is 70x58 by default.
                Return New Size(71, 55)
            End Get
        End Property

        ''' <see cref="WidgetBase.DefaultPadding">DefaultPadding</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                ' A 4 px padding on each side shrinks the area in which the image is centred.
                Return New Padding(4)
            End Get
        End Property

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawGalleryButtonBackground(e.Graphics, Me)
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

            If Not Me.oImage Is Nothing Then
                ' The image's enabled look follows IsInheritedEnabled. Without an image nothing is
                ' drawn in the foreground.
                DrawingHelpers.DrawImage(e.Graphics, Me.oImage, Me.oBoundsWithoutPadding, ContentAlignment.MiddleCenter, Me.IsInheritedEnabled)
            End If

        End Sub

        ''' <see cref="WidgetBase.OnMouseUp">OnMouseUp</see>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)

            ' This runs after base handling, so the release is processed before the popup closes.
            Me.ClosePopupIfPopup()
        End Sub
    End Class
End Namespace
