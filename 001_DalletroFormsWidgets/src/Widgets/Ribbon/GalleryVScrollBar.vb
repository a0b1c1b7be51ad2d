Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents a vertical scroll bar specific to and to be used in <see cref="Gallery">Gallery</see> widgets
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GalleryVScrollBar
        Inherits VScrollBar

#Region "Members"

        ''' <summary>
        ''' The current <see cref="RibbonScrollBarMode">RibbonScrollBarMode</see> of how much space this widget should take 
        ''' </summary>
        ''' <remarks></remarks>
        Protected oMode As RibbonScrollBarMode = RibbonScrollBarMode.Regular

        ''' <summary>
        ''' Expand button on the bottom on the vertical <see cref="Gallery">Gallery</see> scroll to extend 
        ''' </summary>
        ''' <remarks></remarks>
        Protected oExpandButton As ScrollBarButton

#End Region

        ''' <summary>
        ''' Creates a new instance of that widget
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()

            ' The up arrow starts disabled.
            Me.oFirstArrow.Enabled = False
            Me.oExpandButton = New ScrollBarButton(Me, GlyphButtonType.Expand)
            Me.Add(Me.oExpandButton)
            ' A click on the expand button is forwarded as ExpandButtonClicked.
            AddHandler Me.oExpandButton.Click, AddressOf OnExpandButtonClicked
        End Sub

        ''' <summary>
        ''' Raised when the expand button is clicked
        ''' </summary>
        ''' <remarks></remarks>
        Public Event ExpandButtonClicked()

        ''' <summary>
        ''' Handle clicking the expand button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OnExpandButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The event carries no sender or arguments.
            RaiseEvent ExpandButtonClicked()
        End Sub

        ''' <summary>
        ''' Gets or sets the current <see cref="RibbonScrollBarMode">RibbonScrollBarMode</see> of how much space this widget should take 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DisplayMode() As RibbonScrollBarMode
            Get
                Return Me.oMode
            End Get
            Set(ByVal value As RibbonScrollBarMode)
                ' Setting the current mode again returns early and skips the layout.
                If Me.oMode = value Then
                    Return
                End If
                Me.oMode = value

                ' Only Collapsed and Regular swap the arrow glyphs; any other mode keeps the
                ' current glyphs but still runs layout.
                Select Case value
                    Case RibbonScrollBarMode.Collapsed
                        Me.oFirstArrow.ButtonType = GlyphButtonType.SmallUpArrow
                        Me.oLastArrow.ButtonType = GlyphButtonType.SmallDownArrow

                    Case RibbonScrollBarMode.Regular
                        Me.oFirstArrow.ButtonType = GlyphButtonType.UpArrow
                        Me.oLastArrow.ButtonType = GlyphButtonType.DownArrow
                End Select

                ' Layout runs again because the arrow glyph sizes differ between modes.
                Me.Layout()
            End Set
        End Property

        ''' <summary>
        ''' Collapsed, the bar is three stacked buttons, up, down and expand, with no thumb: a 60 px
        ''' bar gives 20 px to each. Regular keeps the base layout and hides the expand button.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            MyBase.InternalLayout(g)
            Me.oThumb.Visible = (Me.oMode <> RibbonScrollBarMode.Collapsed)
            Me.oExpandButton.Visible = (Me.oMode = RibbonScrollBarMode.Collapsed)
            If Me.oMode = RibbonScrollBarMode.Collapsed Then
                Dim iStep As Integer = Me.oBounds.Height \ 3
                Me.oFirstArrow.SetBoundsCore(0, 0, Me.oBounds.Width, iStep, BoundsSpecified.All)
                Me.oLastArrow.SetBoundsCore(0, iStep, Me.oBounds.Width, iStep, BoundsSpecified.All)
                Me.oExpandButton.SetBoundsCore(0, iStep * 2, Me.oBounds.Width, Me.oBounds.Height - iStep * 2, BoundsSpecified.All)
            End If
        End Sub
    End Class
End Namespace
