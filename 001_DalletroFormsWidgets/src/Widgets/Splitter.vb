Imports System.ComponentModel

Namespace Widgets

	''' <summary>
	''' Represent a resizer widget used to resize other widgets placed inside a container.
	''' </summary>
	<ToolboxBitmap(GetType(ToolboxImages), "splitter.png"), Widget(True)> _
	Public Class Splitter
		Inherits WidgetBase

		''' <summary>
		''' Holds the location of the mouse when a button was pressed.
		''' </summary>
		Protected oMouseDownPoint As Point

		''' <summary>
		''' Holds the last location of the mouse cursor.
		''' </summary>
		Protected oLastMousePosition As Point

		''' <summary>
		''' Specified if change is made to all widget when a resize occured.
		''' </summary>
		Protected bLiveResize As Boolean = False

		''' <summary>
		''' Allocates a new Splitter with a default docking of left.
		''' </summary>
		Public Sub New()
			' The field is set directly so construction runs no container layout. Left matches the
			' DefaultValue on Dock.
			oDock = DockStyle.Left
		End Sub

		''' <summary>
		''' Gets or sets a boolean value specifying if the change is applied to all resized widget 
		''' on mouse move or only when mouse is released.
		''' </summary>
		<DefaultValue(GetType(Boolean), "False")> _
		Public Property LiveResize() As Boolean
			Get
				Return Me.bLiveResize
			End Get
			Set(ByVal value As Boolean)
				Me.bLiveResize = value
			End Set
		End Property

		''' <summary>
		''' Gets the default size of the widget.
		''' </summary>
		Public Overrides ReadOnly Property DefaultSize() As Size
			Get
				' The square default fits both vertical and horizontal docking.
				Return New Size(6, 6)
			End Get
		End Property

		''' <summary>
		''' Gets or sets which edge of the parent container widget to which a widget is docked.
		''' </summary>
		<Category("Layout"), DefaultValue(GetType(DockStyle), "Left")> _
		Public Overrides Property Dock() As DockStyle
			Get
				Return MyBase.oDock
			End Get
			Set(ByVal Value As DockStyle)
				If MyBase.oDock <> Value Then
					' Only the four edge dockings are accepted. Fill and None throw
					' ArgumentException, and the previous dock is kept.
					If Value <> DockStyle.Left AndAlso Value <> DockStyle.Bottom AndAlso Value <> DockStyle.Right AndAlso Value <> DockStyle.Top Then
					Throw New ArgumentException("Splitter value : " + [Enum].GetName(GetType(DockStyle), Value))
					End If
					MyBase.oDock = Value
					If Me.oContainer IsNot Nothing Then
						' The container is laid out again because moving the splitter to another
						' edge moves its neighbours.
						Me.oContainer.Layout()
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Indicates whether the widget can take the keyboard focus or not.
		''' </summary>
		Public Overrides ReadOnly Property CanFocus() As Boolean
			Get
				Return False
			End Get
		End Property

		''' <summary>
		''' Fired when the state of the widget is changed.
		''' </summary>
		''' <param name="oNewState">The new state of the widget.</param>
		Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As Widgets.WidgetState)
			'invalidate always when color change
			Me.Invalidate()
		End Sub

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			e.Renderer.DrawSplitter(e.Graphics, Me)
		End Sub

		''' <summary>
		''' Gets the target of the splitter.
		''' </summary>
		''' <returns>Target of the splitter.</returns>
		''' <remarks>The target of the splitter is the widget just before with the same container.</remarks>
		Protected Function GetTargetWidget() As WidgetBase
			' The target is the previous sibling in child order. The first child, or a splitter
			' with no parent, gets Nothing, and nothing is resized.
			If Me.ParentContainer IsNot Nothing Then
				Dim iIndex As Integer = Me.ParentContainer.Children.IndexOf(Me)
				If iIndex > 0 Then
					Return Me.ParentContainer.Children(iIndex - 1)
				End If
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Draws a splitter line path like to windows behavior.
		''' </summary>
		''' <param name="bVertical">Vertical or horizontal.</param>
		''' <param name="oPt">Point to which end the line. This point is in the surface's coordinates.</param>
		Protected Sub DrawReversibleSplitter(ByVal bVertical As Boolean, ByVal oPt As Point)
			'draw a ghost line from first to second in screen coord
			Dim oSplitterBounds As Rectangle = Me.BoundsInSurface
			Dim oStart, oEnd As Point
			' Each line is drawn twice, one pixel apart, to form a 2 px ghost line.
			' DrawReversibleLine inverts pixels, so repeating the same call at the same point
			' erases it.
			If bVertical Then
				oStart = New Point(oPt.X, oSplitterBounds.Top)
				oEnd = New Point(oPt.X, oSplitterBounds.Bottom)
				oStart = oSurface.PointToScreen(oStart)
				oEnd = oSurface.PointToScreen(oEnd)
				ControlPaint.DrawReversibleLine(oStart, oEnd, Color.White)
				oStart.X += 1
				oEnd.X += 1
				ControlPaint.DrawReversibleLine(oStart, oEnd, Color.White)
			Else
				oStart = New Point(oSplitterBounds.Left, oPt.Y)
				' Right - 1 keeps the horizontal line inside the splitter's own width.
				oEnd = New Point(oSplitterBounds.Right - 1, oPt.Y)
				oStart = oSurface.PointToScreen(oStart)
				oEnd = oSurface.PointToScreen(oEnd)
				ControlPaint.DrawReversibleLine(oStart, oEnd, Color.White)
				oStart.Y += 1
				oEnd.Y += 1
				ControlPaint.DrawReversibleLine(oStart, oEnd, Color.White)
			End If
		End Sub

		Private Function IsVerticalSplitter() As Boolean
			' Left and Right docking resize widths; Top and Bottom resize heights.
			Return (Me.oDock = DockStyle.Left OrElse Me.oDock = DockStyle.Right)
		End Function

		''' <summary>
		''' Fired when a mouse button is pressed over the widget. The press point starts the drag.
		''' </summary>
		Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
			MyBase.OnMouseDown(e)
			Me.oMouseDownPoint = e.Location
			Me.oLastMousePosition = e.Location
		End Sub

		''' <summary>
		''' Fired when the mouse moves. While the left button drags the splitter, live resize
		''' changes the target by each step at once; otherwise the ghost line follows the mouse on
		''' the surface, and the release applies the whole drag.
		''' </summary>
		Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
			MyBase.OnMouseMove(e)
			If e.Button <> MouseButtons.Left OrElse Me.oMouseDownPoint = Point.Empty Then
				Return
			End If
			If Me.bLiveResize Then
				Dim oTargetWidget As WidgetBase = Me.GetTargetWidget()
				If oTargetWidget IsNot Nothing Then
					If IsVerticalSplitter() Then
						oTargetWidget.Width += (e.X - Me.oLastMousePosition.X)
					Else
						oTargetWidget.Height += (e.Y - Me.oLastMousePosition.Y)
					End If
				End If
			ElseIf Me.oSurface IsNot Nothing Then
				' The old line is inverted back before the new one is drawn. The points are moved
				' from the container's coordinates to the surface's.
				Dim oOffset As Point = New Point(Me.BoundsInSurface.X - Me.oBounds.X, Me.BoundsInSurface.Y - Me.oBounds.Y)
				If Me.oLastMousePosition <> Me.oMouseDownPoint Then
					Me.DrawReversibleSplitter(IsVerticalSplitter(), New Point(Me.oLastMousePosition.X + oOffset.X, Me.oLastMousePosition.Y + oOffset.Y))
				End If
				Me.DrawReversibleSplitter(IsVerticalSplitter(), New Point(e.X + oOffset.X, e.Y + oOffset.Y))
			End If
			Me.oLastMousePosition = e.Location
		End Sub

		''' <summary>
		''' Fired when a mouse button is released over the widget.
		''' </summary>
		''' <param name="e">Holds the button that was pressed, the click count and the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
			MyBase.OnMouseUp(e)

			'if user release the mouse and not live resizing make the change
			If Not Me.bLiveResize Then
				'get previosu widget
				Dim oTargetWidget As WidgetBase = Me.GetTargetWidget()

				' With live resize on, sizes change during the drag, so only the non-live mode
				' applies the delta here. For example, pressed at Y 100 and released at Y 80
				' shrinks the target by 20.
				If oTargetWidget IsNot Nothing Then 'change the docking according to the delta
					If IsVerticalSplitter() Then
						oTargetWidget.Width -= (Me.oMouseDownLocation.X - Me.oLastMousePosition.X)
					Else
						oTargetWidget.Height -= (Me.oMouseDownPoint.Y - e.Y)
					End If
				End If
			End If
			' The press point is cleared after every release, whatever the resize mode.
			Me.oMouseDownPoint = Point.Empty
		End Sub

		''' <summary>
		''' Fired when the mouse enters the widget.
		''' </summary>
		Protected Friend Overrides Sub OnMouseEnter()
			MyBase.OnMouseEnter()
			If Me.oDock = DockStyle.Left OrElse Me.oDock = DockStyle.Right Then
				'left right change width
				Me.oSurface.Cursor = Cursors.VSplit
			ElseIf Me.oDock = DockStyle.Bottom OrElse Me.oDock = DockStyle.Top Then
				'top bottom change height
				Me.oSurface.Cursor = Cursors.HSplit
			End If
		End Sub

		''' <summary>
		''' Fired when the mouse leaves the widget.
		''' </summary>
		Protected Friend Overrides Sub OnMouseLeave()
			MyBase.OnMouseLeave()
			' Restores the default cursor replaced by the split cursor on entry.
			Me.oSurface.Cursor = Cursors.Default
		End Sub

	End Class
End Namespace
