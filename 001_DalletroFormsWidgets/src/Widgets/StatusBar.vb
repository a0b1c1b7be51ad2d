Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets

	''' <summary>
	''' Represents a status bar of docking state bottom dedicated for holding 
	''' 'toolTips, progress bars, combos or any widget you think relevant to be here.
	''' </summary>
	<Designer(GetType(StatusBarDesigner)), ToolboxBitmap(GetType(ToolboxImages), "statusbar.png")> _
	Public Class StatusBar : Inherits StackLayoutContainer : Implements INcMessageRedirector

		'hold the number of widgets placed inside the extension
		Protected iWidgetsInExtension As Integer = 0

		''' <summary>
		''' Specifies if the status bar should draw resize grip at the right.
		''' </summary>
		Protected bShowGrip As Boolean = True

		''' <summary>
		''' Holds the widget normal rectangle (without extension).
		''' </summary>
		Protected oNormalRect As Object

		''' <summary>
		''' Holds the rectangle of extended area.
		''' </summary>
		Protected oExtensionRect As Rectangle

		''' <summary>
		''' Holds the rectangle of resize grip.
		''' </summary>
		Protected oGripRect As Rectangle

		''' <summary>
		''' Creates a new instance of this class.
		''' </summary>
		Public Sub New()
			MyBase.New()
			' Fields are set directly so construction triggers no layout. Bottom docking and
			' left-to-right stacking are the defaults.
			MyBase.oDock = DockStyle.Bottom
			MyBase.oLayoutType = StackLayoutType.HorizontalLtoR
		End Sub

		''' <summary>
		''' Fired when user modify the children collection typically through widget designer.
		''' </summary>
		''' <param name="sender">The container widget.</param>
		''' <param name="e">Event arguments.</param>
		Protected Overrides Sub ChildrenCollectionChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
			MyBase.ChildrenCollectionChanged(sender, e)
		End Sub

		''' <summary>
		''' Indicates that the container handle layout of children instead of the children widget
		''' implementing their own.
		''' </summary>
		Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
			Get
				' The status bar always positions its children itself.
				Return True
			End Get
		End Property

		''' <summary>
		''' Fired when a mouse button is pressed over the widget.
		''' </summary>
		''' <param name="e">Holds the button that was pressed, the click count and the coordinates of the mouse cursor, relative to the upper-left corner of the control.</param>
		Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
			MyBase.OnMouseDown(e)
		End Sub

		''' <summary>
		''' Gets the rectangle of extension area when a number of widget are present inside this widget.
		''' </summary>
		''' <seealso cref="WidgetsInExtension">WidgetsInExtension</seealso>
		<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property ExtensionRect() As Rectangle
			Get
				Return Me.oExtensionRect
			End Get
		End Property

		''' <summary>
		''' Gets the default size of this status bar.
		''' </summary>
		Public Overrides ReadOnly Property DefaultSize() As Size
			Get
				Return New Size(100, 22)
			End Get
		End Property

		''' <summary>
		''' Gets or sets a boolean value specifying if the status bar automatically draw a resize 
		''' grip on the right border.
		''' </summary>
		Public Property ShowGrip() As Boolean
			Get
				Return Me.bShowGrip
			End Get
			Set(ByVal Value As Boolean)
				Me.bShowGrip = Value
				' Layout runs on every assignment, including an unchanged value.
				Me.Layout()
			End Set
		End Property

		''' <summary>
		''' Gets or sets which edge of the parent container widget to which a widget is docked.
		''' </summary>
		<Category("Layout"), DefaultValue(GetType(DockStyle), "Bottom")> _
		Public Overrides Property Dock() As DockStyle
			Get
				Return Me.oDock
			End Get
			Set(ByVal Value As DockStyle)
				If Me.oDock <> Value Then
					' Unlike Splitter, any DockStyle is accepted here.
					Me.oDock = Value
					If Me.oContainer IsNot Nothing Then
						Me.oContainer.Layout()
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the number of widgets that are inside the extension of the status bar.
		''' </summary>
		''' <remarks>All the widgets placed at the beginning until this limit, will be placed
		''' inside the left part of the status bar and widgets in the left extension.
		''' You should use this property to create sections inside a status bar since only a specific 
		''' number of widget can be used.</remarks>
		<DefaultValue(0), Browsable(False)> _
		Public Property WidgetsInExtension() As Integer
			Get
				Return Me.iWidgetsInExtension
			End Get
			Set(ByVal Value As Integer)
				If Me.iWidgetsInExtension <> Value Then
					Me.iWidgetsInExtension = Value
					' Layout runs only on change. The value goes unchecked against the child
					' count.
					Me.Layout()
				End If
			End Set
		End Property

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			e.Renderer.DrawStatusBarBackground(e.Graphics, Me)
		End Sub

		''' <summary>
		''' The last WidgetsInExtension widgets move to the right end, before the grip, and the
		''' extension runs from 3 px before the first of them to the right edge. The grip is the
		''' 16x16 bottom right corner. Both rectangles are in the coordinates of oBounds.
		''' </summary>
		Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
			MyBase.InternalLayout(g)
			Dim iRight As Integer = Me.oMargin.Left + Me.oPadding.Left + Me.oBoundsWithoutPadding.Width
			Me.oGripRect = Rectangle.Empty
			If Me.bShowGrip Then
				Me.oGripRect = New Rectangle(Me.oBounds.Right - 16, Me.oBounds.Bottom - 16, 16, 16)
				iRight -= 16
			End If
			Me.oExtensionRect = Rectangle.Empty
			Dim iCount As Integer = Math.Min(Me.iWidgetsInExtension, Me.oChildren.Count)
			For i As Integer = Me.oChildren.Count - 1 To Me.oChildren.Count - iCount Step -1
				Dim oWidget As WidgetBase = Me.oChildren(i)
				iRight -= oWidget.Width
				oWidget.SetBoundsCore(iRight, oWidget.Top, oWidget.Width, oWidget.Height, BoundsSpecified.All)
				iRight -= Me.iItemSpacing
			Next
			If iCount > 0 Then
				Dim iLeft As Integer = Me.oBounds.Left + Me.oChildren(Me.oChildren.Count - iCount).Left - 3
				Me.oExtensionRect = New Rectangle(iLeft, Me.oBounds.Top, Me.oBounds.Right - iLeft, Me.oBounds.Height)
			End If
		End Sub

		''' <summary>
		''' Redefine this method to attach this widget to a valid resize message
		''' redirector.
		''' </summary>
		Friend Overrides Sub OnPreRender()
			MyBase.OnPreRender()
			' Registers before rendering so the surface can ask Redirect about non-client hits.
			' The Contains check keeps a single registration across repeated renders.
			If oSurface IsNot Nothing AndAlso Not oSurface.GetNcMessageRedirections().Contains(Me) Then
				oSurface.GetNcMessageRedirections().Add(Me)
			End If
		End Sub

		''' <summary>
		''' Redefine this method to detach this widget from the resize message
		''' redirector list.
		''' </summary>
		Friend Overrides Sub OnPostRender()
			MyBase.OnPostRender()
			' Unregisters after rendering, so the surface stops forwarding hits once rendering
			' ends.
			If oSurface IsNot Nothing AndAlso oSurface.GetNcMessageRedirections().Contains(Me) Then
				oSurface.GetNcMessageRedirections().Remove(Me)
			End If
		End Sub

		''' <summary>
		''' This method is invoked when a resize message is received by the surface.
		''' This method should return true to specify to the surface that the non client aerea
		''' has been located at the specified point.
		''' </summary>
		''' <param name="oPt">Location of the non client part of the surface.</param>
		''' <returns>true if the non client aerea includes this location, false otherwise.</returns>
		Public Function Redirect(ByVal oPt As System.Drawing.Point) As Boolean Implements INcMessageRedirector.Redirect
			' Only points inside the grip rectangle are claimed, so an empty grip rectangle claims
			' nothing.
			If Me.oGripRect.Contains(oPt) Then
				Return True
			Else
				Return False
			End If
		End Function

	End Class

End Namespace
