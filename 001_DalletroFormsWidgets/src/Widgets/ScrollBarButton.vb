Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports Dalletro.Forms.Widgets.Animation

Namespace Widgets

	''' <summary>
	''' Represents the button widget found at both ends of the scroll bars.
	''' These buttons can be repeated clicked.
	''' </summary>
	Public Class ScrollBarButton
		Inherits RepeatButton

		''' <summary>
		''' This member holds a reference to the scroll bar instance.
		''' </summary>
		Protected oScrollBar As ScrollBarBase

		''' <summary>
		''' Initializes a new instance of the ScrollBarButton class.
		''' </summary>
		''' <param name="_ScrollBar">The scroll bar containing the button.</param>
		''' <param name="_Type">The glyph of the button.</param>
		Public Sub New(ByVal _ScrollBar As ScrollBarBase, ByVal _Type As GlyphButtonType)
			MyBase.New(_Type)
			oScrollBar = _ScrollBar
		End Sub

		''' <summary>
		''' Gets or sets a boolean value specifying if the border of the button needs to be shown.
		''' </summary>
		Public Overrides Property ShowBorder() As Boolean
			Get
				' The border follows the scroll bar's hot state rather than a stored flag, so it
				' shows only while a scroll bar is attached and hot. The setter is ignored.
				Return (oScrollBar IsNot Nothing AndAlso oScrollBar.IsHot())
			End Get
			Set(ByVal Value As Boolean)
				'do nothing
			End Set
		End Property

		''' <summary>
		''' Gets or sets the type of glyph for the button.
		''' </summary>
		Public Property ButtonType() As GlyphButtonType
			Get
				Return Me.oButtonType
			End Get
			Set(ByVal Value As GlyphButtonType)
				' Repaint only on an actual change, so assigning the same glyph causes no redraw.
				If Me.oButtonType <> Value Then
					Me.oButtonType = Value
					Me.Invalidate()
				End If
			End Set
		End Property

		''' <summary>
		''' Indicates whether the widget can take the keyboard focus or not.
		''' </summary>
		Public Overrides ReadOnly Property CanFocus() As Boolean
			Get
				' Returning False keeps the keyboard focus on the scrolled content when the button
				' is clicked.
				Return False
			End Get
		End Property

		''' <summary>
		''' Fired when the mouse enters the widget.
		''' </summary>
		Protected Friend Overrides Sub OnMouseEnter()
			MyBase.OnMouseEnter()
			' Reset the cursor on entry so a cursor set by a neighbouring widget, such as a
			' splitter's split cursor, does not stay over the button.
			Me.oSurface.Cursor = Cursors.Default
		End Sub

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			' Only a gallery vertical scroll bar in Collapsed mode gets the collapsed look. Any
			' other container, or no container, falls through to the regular background.
			If (Me.oContainer IsNot Nothing) AndAlso (TypeOf Me.oContainer Is Ribbon.GalleryVScrollBar) Then
				If CType(Me.oContainer, Ribbon.GalleryVScrollBar).DisplayMode = RibbonScrollBarMode.Collapsed Then
				e.Renderer.DrawScrollBarButtonBackground(e.Graphics, Me, RibbonScrollBarMode.Collapsed)
				Return
				End If
			End If
			e.Renderer.DrawScrollBarButtonBackground(e.Graphics, Me, RibbonScrollBarMode.Regular)
		End Sub

	End Class

	''' <summary>
	''' Represents the scroll thumb widget found in scroll bars.
	''' </summary>
	Public Class ScrollBarThumb
		Inherits Button

		Private oMouseLastPos As Point = Point.Empty
		Private bMouseDown As Boolean = False
		Private oScrollBar As ScrollBarBase
		Private eThumbType As ScrollBarThumbType = ScrollBarThumbType.Vertical

		''' <summary>
		''' Initializes a new instance of the ScrollBarThumb class.
		''' </summary>
		''' <param name="_ScrollBar">The scroll bar containing the thumb.</param>
		''' <param name="_Type">The type of thumb.</param>
		Public Sub New(ByVal _ScrollBar As ScrollBarBase, ByVal _Type As ScrollBarThumbType)
			oScrollBar = _ScrollBar
			eThumbType = _Type
		End Sub

		''' <summary>
		''' Gets the type of thumb.
		''' </summary>
		Public ReadOnly Property ThumbType() As ScrollBarThumbType
			Get
				Return Me.eThumbType
			End Get
		End Property

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			e.Renderer.DrawScrollBarThumbBackground(e.Graphics, Me)
		End Sub

		''' <summary>
		''' Fired when a mouse button is pressed over the widget. A left press starts the drag from
		''' that point, in the scroll bar's coordinates.
		''' </summary>
		Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
			MyBase.OnMouseDown(e)
			If e.Button = MouseButtons.Left Then
				Me.bMouseDown = True
				Me.oMouseLastPos = e.Location
			End If
		End Sub

		''' <summary>
		''' Fired when the mouse hovers the widget.
		''' </summary>
		''' <param name="e">Holds the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
			MyBase.OnMouseMove(e)

			If Me.bMouseDown Then
				Dim iLastPos As Integer = Me.Top
				Dim iLastLeft As Integer = Me.Left
				' The delta is taken from the stored point, not from the mouse-down point, because
				' the thumb itself moves under the cursor.
				Me.oScrollBar.OnThumbMoved(New Point(e.X - oMouseLastPos.X, e.Y - oMouseLastPos.Y))
				' The stored Y advances only by how far the scroll bar actually moved the thumb,
				' so a clamped move keeps the rest pending. For example, stored Y 10, mouse at 18
				' and thumb moved only 5 gives stored Y 15, leaving 3 px for the next move.
				Me.oMouseLastPos.Y = Me.oMouseLastPos.Y + (Me.Top - iLastPos)
				Me.oMouseLastPos.X = Me.oMouseLastPos.X + (Me.Left - iLastLeft)
			End If
		End Sub

		''' <summary>
		''' Fired when a mouse button is released over the widget.
		''' </summary>
		''' <param name="e">Holds the button that was pressed, the click count and the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
			MyBase.OnMouseUp(e)
			' The drag flag is cleared before notifying the scroll bar, so no mouse move handled
			' after this point drags the thumb.
			Me.bMouseDown = False
			Me.oScrollBar.OnThumbStopMoved()
		End Sub

	End Class

	''' <summary>
	''' Represents a window scroll widget used as part of a composite widget.
	''' </summary>
	''' <remarks>A scroll button has no visual aspect. The parent widget has to implement 
	''' a method that will do the scroll. This method is invoked on the widget firing event Clicked.</remarks>
	Public Class ScrollWidget
		Inherits GlyphButton

		''' <summary>
		''' Indicates whether the widget can take the keyboard focus or not.
		''' </summary>
		Public Overrides ReadOnly Property CanFocus() As Boolean
			Get
				' The parent composite widget does the scrolling on Clicked, so this widget never
				' takes focus away from it.
				Return False
			End Get
		End Property

	End Class

End Namespace
