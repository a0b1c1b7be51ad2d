' Read-only event arguments pairing a Graphics with a bounds rectangle; ContainerBase creates them
' with its own oBounds when raising its draw-background and draw-foreground events.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Namespace Widgets

Public Class DrawEventArgs
    Inherits EventArgs

    Private oGraphics As Drawing.Graphics
    Private oRect As Drawing.Rectangle

    Public Sub New(ByVal _g As Drawing.Graphics, ByVal _Bounds As Drawing.Rectangle)
        MyBase.New()
        Me.oGraphics = _g
        Me.oRect = _Bounds
    End Sub

    Public ReadOnly Property Graphics() As Drawing.Graphics
        Get
            Return oGraphics
        End Get
    End Property

    Public ReadOnly Property Bounds() As Drawing.Rectangle
        Get
            Return oRect
        End Get
    End Property

End Class
End Namespace
