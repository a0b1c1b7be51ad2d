Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Animation
Imports Dalletro.Forms.Common

Namespace Widgets

	''' <summary>
	''' Represents a button widget with a drop down.
	''' </summary>
	<Widget(True), ToolboxBitmap(GetType(ToolboxImages), "Button.png"), Designer(GetType(Dalletro.Forms.Widgets.Design.SplitButtonDesigner)), DesignTimeVisible(False)> _
		Public Class SplitButton
		Inherits Button

		''' <summary>
		''' Holds the configuration for the 2 button style. 
		''' </summary>
		Protected eSplitButtonStyle As SplitButtonStyle = SplitButtonStyle.None

		''' <summary>
		''' Holds the instance of popup. 
		''' </summary>
		Protected oPopup As Popup

		''' <summary>
		''' Holds the bounds of the split button, in the container's coordinates like oBounds.
		''' </summary>
		Protected oSplitBounds As Rectangle

		''' <summary>
		''' Holds the bounds of the button part of the widget, in the container's coordinates
		''' like oBounds.
		''' </summary>
		Protected oNonSplitBounds As Rectangle

		''' <summary>
		''' Holds a boolean value indicating whether the mouse cursor is over the split part of the widget or not.
		''' </summary>
		Protected bMouseHoverSplit As Boolean = False

		''' <summary>
		''' The dropdown projection.
		''' </summary>
		Protected oProjection As PopupProjection = PopupProjection.Bottom

		''' <summary>
		''' Allocates a new SplitButton.
		''' </summary>
		Public Sub New()
			MyBase.New()

			' Base fields are set directly instead of through properties, so no layout or repaint
			' runs while the object is still being built.
			MyBase.oTextAlign = ContentAlignment.MiddleCenter
			MyBase.bShowBorder = True   'border must always be drawn on this widget
			MyBase.bAutoSize = False    'optimal size depends on string content given by the user, we cant find automagically the prefered size
		End Sub

		''' <summary>
		''' Gets or sets indications on how to position the popup.
		''' </summary>
		<Description("Indicates on which side of the button the popup has to be shown."), DefaultValue(GetType(PopupProjection), "Bottom")> _
		Public Overridable Property PopupProjection() As PopupProjection
			Get
				Return Me.oProjection
			End Get
			Set(ByVal Value As PopupProjection)
				Me.oProjection = Value
			End Set
		End Property

		''' <summary>
		''' Indicates if the mouse cursor is hovering the drop down part of the button or not.
		''' </summary>
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
		Public ReadOnly Property MouseHoverSplit() As Boolean
			Get
				Return bMouseHoverSplit
			End Get
		End Property

		''' <summary>
		''' Indicates the bounds of the split button, in the container's coordinates.
		''' </summary>
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
		Public ReadOnly Property SplitBounds() As Rectangle
			Get
				Return Me.oSplitBounds
			End Get
		End Property

		''' <summary>
		''' Indicates the bounds of the button part of the widget, in the container's coordinates.
		''' </summary>
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
		Public ReadOnly Property NonSplitBounds() As Rectangle
			Get
				Return Me.oNonSplitBounds
			End Get
		End Property

		''' <summary>
		''' Gets or sets the popup to show.
		''' </summary>
		<Description("The popup associated to the button.")> _
		Public Property DropDown() As Popup
			Get
				Return Me.oPopup
			End Get
			Set(ByVal Value As Popup)
				' This is a reference comparison. Reassigning the same popup keeps a single Closed
				' handler instead of adding a second one.
				If Me.oPopup IsNot Value Then
					If Me.oPopup IsNot Nothing Then
						' Detach from the old popup first. Otherwise its Closed event would still
						' repaint this button after a new popup is assigned.
						RemoveHandler Me.oPopup.Closed, AddressOf OnPopupClosed
					End If
					Me.oPopup = Value
					If Me.oPopup IsNot Nothing Then
						AddHandler Me.oPopup.Closed, AddressOf OnPopupClosed
						'set as related widget of the popup
						Me.oPopup.SetRelatedWidget(Me)
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Fired when a popup attached to the composite widget is closed.
		''' </summary>
		''' <param name="sender">The source of the event.</param>
		''' <param name="e">An EventArgs that contains no event data.</param>
		Private Sub OnPopupClosed(ByVal sender As Object, ByVal e As EventArgs)
			' Repaint so the button's look is refreshed once the popup has gone.
			Me.Invalidate()
		End Sub

		''' <summary>
		''' Indicates whether the widget can take the keyboard focus or not.
		''' </summary>
		Public Overrides ReadOnly Property CanFocus() As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' Gets or sets which part of the button will show the popup.
		''' </summary>
		<Description("Indicates which part of the button will show the popup."), DefaultValue(GetType(SplitButtonStyle), "None")> _
		Public Property SplitButtonStyle() As SplitButtonStyle
			Get
				Return eSplitButtonStyle
			End Get
			Set(ByVal Value As SplitButtonStyle)
				If Me.eSplitButtonStyle <> Value Then
					Me.eSplitButtonStyle = Value
					' A style change may alter the preferred size, so a size change is signalled
					' rather than only a repaint.
					Me.PreferedSizeChanging()
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets a boolean value specifying if the widget automatically adjusts its size 
		''' based on its content.
		''' </summary>
		<Category("Layout"), DefaultValue(False)> _
		Public Overrides Property AutoSize() As Boolean
			Get
				Return MyBase.bAutoSize
			End Get
			Set(ByVal Value As Boolean)
				If MyBase.bAutoSize <> Value Then
					MyBase.bAutoSize = Value
					Me.Layout()
				End If
			End Set
		End Property

		''' <summary>
		''' Gets a boolean value specifying if the widget contains a shown Popup widget or not.
		''' </summary>
		''' <remarks>Includes the widgets in the children of popups shown.</remarks>
		<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public Overrides ReadOnly Property IsPopupShown() As Boolean
			Get
				' Only the directly attached popup is checked. With no popup this is always False.
				Return (Me.oPopup IsNot Nothing AndAlso Me.oPopup.IsShown)
			End Get
		End Property

		''' <summary>
		''' Fired when designer is active.
		''' </summary>
		Private Function ShouldSerializeDropDown() As Boolean
			' The designer writes DropDown only when a popup is assigned, so Nothing is never
			' serialized.
			Return (Me.oPopup IsNot Nothing)
		End Function

		''' <summary>
		''' Fired when the accelerator key of the widget is pressed.
		''' </summary>
		Public Overrides Sub QuickActivate()
			' The accelerator key acts as a plain click and does not open the popup.
			Me.PerformClick()
		End Sub

		''' <summary>
		''' Splits the bounds without margins: with a drop-down style the split part is the 11
		''' pixel strip on the right where the arrow is drawn, the rest is the button part.
		''' Without one the whole is the button part and the split part is empty.
		''' </summary>
		Protected Overrides Sub CalculateBounds()
			MyBase.CalculateBounds()
			Me.oNonSplitBounds = Me.oBoundsWithoutMargins
			Me.oSplitBounds = Rectangle.Empty
			If Me.eSplitButtonStyle <> SplitButtonStyle.None Then
				Me.oSplitBounds = New Rectangle(Me.oBoundsWithoutMargins.Right - 11, Me.oBoundsWithoutMargins.Top, 11, Me.oBoundsWithoutMargins.Height)
				Me.oNonSplitBounds.Width -= 11
			End If
		End Sub

		''' <summary>
		''' Fired when the mouse hovers the widget.
		''' </summary>
		''' <param name="e">Holds the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
			MyBase.OnMouseMove(e)

			'check if hovering the split part
			If Me.oBoundsWithoutMargins.Contains(New Point(e.X, e.Y)) Then
				' The flag toggles and the widget repaints only when the cursor crosses the split
				' boundary. Moves outside the margin-less bounds leave the flag unchanged.
				If Me.bMouseHoverSplit <> Me.oSplitBounds.Contains(New Point(e.X, e.Y)) Then
					Me.bMouseHoverSplit = Not Me.bMouseHoverSplit
					Me.Invalidate()
				End If
			End If
		End Sub
		''' <summary>
		''' Returns the surface point where the popup is anchored for the current projection. Bottom
		''' and None both anchor under the left edge; for example, top 30 and height 22 give Y 52.
		''' </summary>
		Private Function GetPopupShowReferencePoint() As Point
			Select Case Me.oProjection
				Case PopupProjection.Bottom, PopupProjection.None
					Return New Point(Me.BoundsInSurface.Left, Me.BoundsInSurface.Top + Me.oBoundsWithoutMargins.Height)
				Case PopupProjection.Top
					Return New Point(Me.BoundsInSurface.Left, Me.BoundsInSurface.Top)
				Case PopupProjection.Right
					Return New Point(Me.BoundsInSurface.Right, Me.BoundsInSurface.Top)
				Case PopupProjection.Left
					Return New Point(Me.BoundsInSurface.Left, Me.BoundsInSurface.Top)
			End Select
		End Function

		''' <summary>
		''' Fired when mouse left button was pressed over the widget.
		''' </summary>
		''' <param name="e">Holds the button that was pressed, the click count and the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
			MyBase.OnMouseDown(e)
			' Disabled widgets and buttons other than the left one leave the state and the popup
			' untouched.
			If Me.IsInheritedEnabled AndAlso e.Button = MouseButtons.Left Then
				If Me.oPopup IsNot Nothing Then
					' Independant opens the popup only when the press lands in the split part.
					' Integral opens it from anywhere on the button. Other styles never open it
					' here.
					Select Case Me.eSplitButtonStyle
						Case SplitButtonStyle.Independant
							'show the popup
							If Me.oSplitBounds.Contains(e.X, e.Y) Then
								Me.oPopup.ShowPopup(Me.HostSurface.PointToScreen(Me.GetPopupShowReferencePoint), Me.HostSurface.Handle, True,Me.PopupProjection)
							End If
						Case SplitButtonStyle.Integral
							Me.oPopup.ShowPopup(Me.HostSurface.PointToScreen(Me.GetPopupShowReferencePoint), Me.HostSurface.Handle, True,Me.PopupProjection)
					End Select
				End If
				'the transition from pressed state to normal happen when the pressure will end
				If Me.bRaiseClickOnMouseDown Then
					' With raise-on-mouse-down, the click fires immediately, after any popup has
					' been shown.
					Me.QuickActivate()
				End If
				'indicate we are pressed
				Me.OnStateChangedInternal(WidgetState.Pressed)
			End If
		End Sub

		''' <summary>
		''' Fired when the state of the widget is changed.
		''' </summary>
		''' <param name="oNewState">The new state of the widget.</param>
		Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
			'save last state
			Dim oLastState As WidgetState = Me.oState
			'update state
			Me.oState = oNewState

			'check if default process is ok
			If Not Me.DesignMode AndAlso Me.IsInheritedEnabled Then
				' Animation events fire only outside design mode and while enabled. The state
				' field and StateChanged are updated in every case.
				Select Case oNewState
					' Going from Pressed straight to Normal sends no animation event; only leaving
					' Hot does.
					Case WidgetState.Normal
						If oLastState = WidgetState.Hot Then
							'UNHOT
							Me.OnStateChanged(AnimationEvent.FromHot)
						End If

					Case WidgetState.Hot
						'HOT
						If oLastState = WidgetState.Normal Then
							Me.OnStateChanged(AnimationEvent.ToHot)
						ElseIf oLastState = WidgetState.Pressed Then
							'UNPRESSED
							Me.OnStateChanged(AnimationEvent.FromPressed)
						End If

					' Pressed sends ToPressed whatever the previous state was.
					Case WidgetState.Pressed
						'PRESSED
						Me.OnStateChanged(AnimationEvent.ToPressed)
				End Select
			End If

			'notify state change
			Me.RaiseStateChanged()
		End Sub

		''' <summary>
		''' Fired when the state of the widget changes; notifies the renderer.
		''' </summary>
		''' <param name="oChange">The state change.</param>
		Protected Overrides Sub OnStateChanged(ByVal oChange As AnimationEvent)
			If Me.IsInheritedEnabled Then
				' Same enabled check as in OnStateChangedInternal, so a disabled button never
				' notifies the renderer.
				ToolkitManager.GetInstance().Renderer.ButtonStateChanged(oChange, Me)
			End If
		End Sub

		''' <summary>
		''' Fired when the foreground of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
			'let the composite widget draw the border and the children
			MyBase.OnDrawForeground(e)

			'draw the drop down glyphs
			If Me.eSplitButtonStyle = SplitButtonStyle.Independant OrElse Me.eSplitButtonStyle = SplitButtonStyle.Integral Then
				'compute the middle of the widget
				Dim iMiddleY As Integer = Me.oBoundsWithoutPadding.Top + (Me.oBoundsWithoutPadding.Height / 2)
				' The "/" above yields a Double that is rounded on assignment to Integer. For
				' example, top 4 and height 15 give 11.5, which becomes 12. The glyph sits 8 px
				' left of the right edge and 1 px above that middle.
				DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(Me.IsInheritedEnabled), New Point(Me.oBoundsWithoutMargins.Right - 8, iMiddleY - 1), DrawingHelpers.GlyphType.SmallDownArrow)
			End If
		End Sub

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			e.Renderer.DrawSplitButtonBackground(e.Graphics, Me)
		End Sub

	End Class
End Namespace
