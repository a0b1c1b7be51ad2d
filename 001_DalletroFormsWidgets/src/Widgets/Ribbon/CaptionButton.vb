Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D

Namespace Widgets.Ribbon

    ''' <summary>
    ''' A button used with the form caption buttons (close, minimize, maximize...)
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CaptionButton
        Inherits Button

        ''' <summary>
        ''' The <see cref="DalletroForm.TitleBarButtonType">TitleBarButtonType</see> of this button
        ''' </summary>
        ''' <remarks></remarks>
        Dim btnType As DalletroForm.TitleBarButtonType

        ''' <summary>
        ''' Creates a new instance of that widget
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal _Type As DalletroForm.TitleBarButtonType)
            ' The button type chooses which caption glyph the renderer draws.
            Me.btnType = _Type
            ' Click is not raised on mouse down for caption buttons.
            Me.bRaiseClickOnMouseDown = False
        End Sub

        ''' <summary>
        ''' Gets or sets the type of this titlebar button
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ButtonType() As DalletroForm.TitleBarButtonType
            Get
                Return Me.btnType
            End Get
            Set(ByVal value As DalletroForm.TitleBarButtonType)
                ' No repaint happens here; a new type shows up on the next paint.
                Me.btnType = value
            End Set
        End Property

        ''' <summary>
        ''' Disable the setting and getting of tooltip 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Property ToolTip() As SuperToolTipItem
            Get
                ' Every read returns a new empty tooltip and every assignment is discarded, so
                ' caption buttons never show a tooltip.
                Return New SuperToolTipItem(String.Empty, String.Empty, String.Empty, Nothing)
            End Get
            Set(ByVal value As SuperToolTipItem)
            End Set
        End Property

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' Nothing is painted while the button is hidden.
            If Me.Visible Then
                e.Renderer.DrawCaptionButton(e.Graphics, Me, oBounds, Me.btnType)
            End If
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        End Sub

    End Class
End Namespace
