Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents a layout container that contains a grid of buttons that scrolls vertically
    ''' </summary>
    ''' <remarks></remarks>
    <Designer(GetType(GalleryDesigner))> _
    Public Class Gallery
        Inherits ContainerBase
        Implements IResizableWidget

#Region "Members"

        ''' <summary>
        ''' The set of up-down arrows on the right of this widget
        ''' </summary>
        ''' <remarks></remarks>
        Protected oVScroll As GalleryVScrollBar

        ''' <summary>
        ''' The size of the widgets inside this gallery
        ''' </summary>
        ''' <remarks></remarks>
        Protected oButtonSize As Size

        ''' <summary>
        ''' The current size of this widget
        ''' </summary>
        ''' <remarks></remarks>
        Protected oCurrentSize As Size

#End Region

#Region "Methods"

        ''' <summary>
        ''' Creates the scroll bar, a fixed child whose value scrolls the buttons, and the default
        ''' 70x58 button size.
        ''' </summary>
        Public Sub New()
            Me.oButtonSize = New Size(70, 58)
            Me.oVScroll = New GalleryVScrollBar
            Me.oChildren.Add(Me.oVScroll)
            AddHandler Me.oVScroll.ValueChanged, AddressOf Me.OnVscrollValueChanged
        End Sub

        ''' <summary>
        ''' Handle vertical scroll value change
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overridable Sub OnVscrollValueChanged()
            ' Children move by the difference between the new scroll value and the value last
            ' applied, stored in the iYOffset field. Going from 0 to 40 moves each child up 40 px;
            ' going back to 10 moves them down 30.
            For Each x As WidgetBase In Me.oChildren
                ' The scroll bar is a fixed widget and never scrolls with the content.
                If Not Me.IsFixedWidget(x) Then
                    x.SetBoundsCore(x.Left, x.Top - (Me.oVScroll.Value - iYOffset), x.Bounds.Width, x.Bounds.Height, BoundsSpecified.All)
                End If
            Next

            Invalidate()
            ' The value is stored after moving the children, so the next change applies only the
            ' difference.
            iYOffset = Me.oVScroll.Value
        End Sub

        ''' <summary>
        ''' Gets or sets the size of the widgets inside this gallery
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <DefaultValue(GetType(Size), "70,58")> _
        Public Property ButtonSize() As Size
            Get
                Return Me.oButtonSize
            End Get
            Set(ByVal value As Size)
                ' Layout is not run again here; the new size is used the next time InternalLayout
                ' runs.
                Me.oButtonSize = value
            End Set
        End Property

        ''' <see cref="ContainerBase.DefaultPadding">DefaultPadding</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                ' The right padding of 18 leaves a column for the vertical scroll bar.
                Return New Padding(2, 2, 18, 2)
            End Get
        End Property

        ''' <see cref="ContainerBase.FixedWidgets">FixedWidgets</see>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property FixedWidgets() As Widgets.WidgetBase()
            Get
                Return New WidgetBase() {Me.oVScroll}
            End Get
        End Property

        ''' <see cref="ContainerBase.ChildrenLayoutImposed">ChildrenLayoutImposed</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
            Get
                ' The gallery places its children itself in a wrapping grid.
                Return True
            End Get
        End Property

        ''' <see cref="ContainerBase.IsFixedWidget">IsFixedWidget</see>
        ''' <remarks></remarks>
        Protected Overrides Function IsFixedWidget(ByVal _Widget As WidgetBase) As Boolean
            Return _Widget Is Me.oVScroll
        End Function

        ''' <see cref="WidgetBase.DefaultSize">DefaultSize</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(236, 60)
            End Get
        End Property

        ''' <see cref="WidgetBase.InternalLayout">InternalLayout</see>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            ' Bounds are computed first because wrapping is checked against oBoundsWithoutPadding.
            Me.CalculateBounds()

            Dim iXOffset As Integer = oPadding.Left + oMargin.Left
            ' This local shadows the iYOffset field used for scrolling, which stays untouched
            ' during layout.
            Dim iYOffset As Integer = oPadding.Top + oMargin.Top
            Dim iFullHeight As Integer = 0

            For Each x As WidgetBase In oChildren
                If Not Me.IsFixedWidget(x) Then
                    If TypeOf x Is MenuHeading Then
                        If Not x.Visible Then
                            ' Headings are always made visible again during layout.
                            x.Visible = True
                        End If
                        'Move to next line with padding
                        If iXOffset <> oPadding.Left + oMargin.Left Then
                            ' A heading starts a new row if the current row already has buttons.
                            ' Rows are separated by a 1 px gap.
                            iXOffset = oPadding.Left + oMargin.Left
                            iYOffset += Me.oButtonSize.Height + 1
                        End If
                        ' A heading spans the full content width and is always 17 px tall.
                        x.SetBoundsCore(oPadding.Left + oMargin.Left, iYOffset, oBoundsWithoutPadding.Width, 17, BoundsSpecified.All)
                        iYOffset += 17
                    Else
                        ' A button wraps when it would pass the right content edge, taken in the
                        ' gallery's own coordinates. For a 236 px gallery with 70 px buttons, rows
                        ' hold buttons at 2, 72 and 142, and the fourth wraps.
                        If iXOffset + oButtonSize.Width > oBoundsWithoutPadding.Right - oBounds.Left Then
                            iXOffset = oPadding.Left + oMargin.Left
                            iYOffset += Me.oButtonSize.Height + 1
                        End If
                        x.SetBoundsCore(iXOffset, iYOffset, oButtonSize.Width, oButtonSize.Height, BoundsSpecified.All)
                        iXOffset += oButtonSize.Width
                    End If
                    iFullHeight = x.Bounds.Top + x.Bounds.Height
                End If
            Next
            ' The scroll maximum is the full content height, down to the bottom of the last row.
            Me.SetVScroll(iFullHeight)

            ' The scroll bar is pinned to the right edge at the system scroll bar width and covers
            ' all but the last pixel of height.
            Me.oVScroll.SetBoundsCore(Me.oBounds.Width - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, 0, System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, Me.oBounds.Height - 1, BoundsSpecified.All)
        End Sub

        ''' <see cref="WidgetBase.OnMouseWheel">OnMouseWheel</see>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ' Each wheel notch scrolls a fixed 40 px whatever the size of Delta; positive Delta
            ' scrolls up.
            If e.Delta > 0 Then
                Me.oVScroll.Scroll(-40)
            Else
                Me.oVScroll.Scroll(40)
            End If
        End Sub

        ''' <summary>
        ''' Handles vertical scroll settings
        ''' </summary>
        ''' <param name="_Max">Gets the maximum point to be scrolled to</param>
        ''' <remarks></remarks>
        Protected Overridable Sub SetVScroll(ByVal _Max As Integer)

            Me.oVScroll.Minimum = 0
            Me.oVScroll.SmallChange = 10
            ' One page equals the gallery's current height.
            Me.oVScroll.LargeChange = Me.Height
            If Me.oVScroll.Value < 0 Then
                Me.oVScroll.Value = 0
            End If
            ' The value is clamped so the last page stays filled. With a maximum of 300 and a
            ' height of 60, the value is at most 240; content shorter than the height gives 0.
            If Me.oVScroll.Value > _Max - Me.oVScroll.LargeChange Then
                Me.oVScroll.Value = Math.Max(0, _Max - Me.oVScroll.LargeChange)
            End If
            Me.oVScroll.Maximum = _Max
        End Sub

        ''' <see cref="ContainerBase.Children">Children</see> 
        ''' <remarks></remarks>
        <Browsable(True)> _
        <Editor(GetType(Design.GalleryItemsCollectionEditor), GetType(UITypeEditor))> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Overrides ReadOnly Property Children() As WidgetCollection
            Get
                Return Me.oChildren
            End Get
        End Property

        ''' <see cref="WidgetBase.OnResize">OnResize</see>
        ''' <remarks></remarks>
        Protected Friend Overrides Sub OnResize()
            MyBase.OnResize()

        End Sub

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' The background is always white rather than coming from the renderer.
            e.Graphics.FillRectangle(Brushes.White, Me.oBounds)
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            ' A light gray line is drawn along the bottom edge.
            e.Graphics.DrawLine(Pens.LightGray, Me.oBounds.Left, Me.oBounds.Bottom - 1, Me.oBounds.Right, Me.oBounds.Bottom - 1)
        End Sub

        ''' <summary>
        ''' Returns the maximum size for this widget
        ''' </summary>
        ''' <param name="g"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMaximumSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size Implements IResizableWidget.GetMaximumSize
            Return Size.Empty
        End Function

        ''' <summary>
        ''' Gets the minimum size to which this widget can be resized
        ''' </summary>
        ''' <param name="g">Graphics object</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetMinimumSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size Implements IResizableWidget.GetMinimumSize
            ' This matches DefaultSize, so the two should change together.
            Return New Size(236, 60)
        End Function

        ''' <summary>
        ''' Gets or sets the current size of the widget
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CurrentSize() As Size Implements IResizableWidget.CurrentSize
            Get
                Return oCurrentSize
            End Get
            Set(ByVal value As Size)
                oCurrentSize = value
            End Set
        End Property

        ''' <summary>
        ''' Gets which handles this widget supports in relevance to its parent 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Resizability() As PopupResizeType Implements IResizableWidget.Resizability
            Get
                Return PopupResizeType.Both
            End Get
        End Property

#End Region
    End Class
End Namespace
