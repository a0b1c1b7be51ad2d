' Carries the Graphics, clip rectangle and renderer that a paint pass hands from widget to widget,
' as PageSwitcher.OnPaint does when it passes the same instance to each page after changing its
' transform.
Imports System.Drawing
Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets

Public Class PaintWidgetArgs

#Region "Constructor"

    ''' <summary>
    ''' Stores the three values as given; each can be replaced later through its property.
    ''' </summary>
    Sub New(ByVal _Graphics As Graphics, ByVal _Rect As Rectangle, ByVal _Renderer As IToolkitRenderer)

        oGraphics = _Graphics
        oClipRectangle = _Rect
        oRenderer = _Renderer

    End Sub

#End Region

#Region "Properties"

    Public Property Graphics() As Graphics

        Get

            Return oGraphics

        End Get
        Set(ByVal Value As Graphics)

            oGraphics = Value

        End Set

    End Property

    Public Property ClipRectangle() As Rectangle

        Get

            Return oClipRectangle

        End Get
        Set(ByVal Value As Rectangle)

            oClipRectangle = Value

        End Set

    End Property

    Public Property Renderer() As IToolkitRenderer

        Get

            Return oRenderer

        End Get
        Set(ByVal Value As IToolkitRenderer)

            oRenderer = Value

        End Set

    End Property

#End Region

#Region "Members"

    Private oGraphics As Graphics
    Private oClipRectangle As Rectangle
    Private oRenderer As IToolkitRenderer

#End Region

End Class

End Namespace
