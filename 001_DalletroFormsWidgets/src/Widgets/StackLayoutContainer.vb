Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets

	''' <summary>
	''' A StackLayoutContainer is the most primary container widget allowing to hold properly 
	''' other widgets. Widgets are stacked vertically in only one column.
	''' </summary>
	<Widget(True), Designer(GetType(StackLayoutDesigner))> _
	Public Class StackLayoutContainer
		Inherits ContainerBase

		'the actual layout type
		Protected oLayoutType As StackLayoutType

		'the spacing between items
		Protected iItemSpacing As Integer = 0

		'the start offset
		Protected iStartOffset As Integer = 0

		''' <summary>
		''' Allocates a new instance of the StackLayoutContainer class.
		''' </summary>
		Public Sub New()
			'default background transparent
			oBackColor = Color.Transparent
		End Sub

		''' <summary>
		''' Fired when the base BackColor property must be serialized by the designer.
		''' </summary>
		''' <returns>true when the back color is not transparent.</returns>
		Protected Overrides Function ShouldSerializeBackColor() As Boolean
			' Transparent is the constructor default, so only other colours are written by the
			' designer.
			Return (oBackColor <> Color.Transparent)
		End Function

		''' <summary>
		''' Gets or sets the offset at which widgets start to stack. 
		''' </summary>
		''' <remarks>Scrolling adds to this offset.</remarks>
		<DefaultValue(GetType(Integer), "0")> _
		Public Property StartOffset() As Integer
			Get
				Return Me.iStartOffset
			End Get
			Set(ByVal Value As Integer)
				If Me.iStartOffset <> Value Then
					Me.iStartOffset = Value
					Me.Layout()
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the spacing between widgets.
		''' </summary>
		<DefaultValue(GetType(Integer), "0")> _
		Public Property ItemSpacing() As Integer
			Get
				Return Me.iItemSpacing
			End Get
			Set(ByVal Value As Integer)
				If Me.iItemSpacing <> Value Then
					Me.iItemSpacing = Value
					Me.Layout()
				End If
			End Set
		End Property

		''' <summary>
		''' Gets or sets the type of layout. This either define the orientation of this control.
		''' </summary>
		<DefaultValue(GetType(StackLayoutType), "HorizontalLtoR")> _
		Public Overridable Property LayoutType() As StackLayoutType
			Get
				Return Me.oLayoutType
			End Get
			Set(ByVal Value As StackLayoutType)
				If Me.oLayoutType <> Value Then
					Me.oLayoutType = Value
					' Orientation changes the preferred size, so a size change is signalled rather
					' than only a layout.
					Me.PreferedSizeChanging()
				End If
			End Set
		End Property

		''' <summary>
		''' Internal method performing the layout of children widgets.
		''' </summary>
		''' <param name="g">Graphics object to use to perform preferred size measure.</param>
		Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
			'compute bounds w/o borders/padding
			Me.CalculateBounds()

			'layout children - horizontal LtoR
			Dim iX As Integer = Me.oBoundsWithoutPadding.Left
			Dim iY As Integer = Me.oBoundsWithoutPadding.Top
			Dim szWidget As Size = New Size(0,0)

			Select Case Me.oLayoutType
				Case StackLayoutType.HorizontalLtoR
					' The first child starts after margin and padding, minus iXOffset, plus
					' StartOffset. For example, margin 2, padding 3, iXOffset 10 and StartOffset 0
					' give X -5.
					iX = Me.oMargin.Left + Me.oPadding.Left - Me.iXOffset + Me.iStartOffset
					Dim oWidget As WidgetBase
					For Each oWidget In Me.oChildren
						' Fixed widgets are skipped: they get no bounds here and take no space in
						' the row.
						If Me.IsFixedWidget(oWidget) = False Then
							szWidget = oWidget.GetPreferedSize(g)
							' Each child is stretched to the full inner height; only its preferred
							' width is used.
							oWidget.SetBoundsCore(iX, Me.oMargin.Top + Me.oPadding.Top, szWidget.Width, Me.oBoundsWithoutPadding.Height, BoundsSpecified.All)

							'move right
							iX += szWidget.Width + Me.iItemSpacing
						End If
					Next
					'layout children - vertical
				Case StackLayoutType.Vertical
					' Vertical stacking starts 1 px below margin and padding. For example, margin
					' 2, padding 3 and both offsets 0 give Y 6.
					iY = 0 - Me.iYOffset + 1 + Me.iStartOffset + Me.oMargin.Top + Me.oPadding.Top
					Dim oWidget As WidgetBase
					For Each oWidget In Me.oChildren
						If Me.IsFixedWidget(oWidget) = False Then
							szWidget = oWidget.GetPreferedSize(g)

							'position child
							oWidget.SetBoundsCore(Me.oMargin.Left + Me.oPadding.Left, iY, Me.oBoundsWithoutPadding.Width, szWidget.Height, BoundsSpecified.All)

							'move down
							iY += szWidget.Height + Me.iItemSpacing
						End If
					Next
			End Select
		End Sub

		''' <summary>
		''' Gets the prefered size the widget would have giving the rule that
		''' are particular to it.
		''' </summary>
		''' <param name="g">Graphics object that can be used during the measure.</param>
		''' <returns>a Size structure filled with prefered Width and Height.</returns>
		Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
			Dim oSize As Size = New Size(0, 0)

			'top to bottom
			'first, calculate all the preferd sizes
			If Me.oChildren.Count = 0 Then
				' An empty container reports 20 x 20 so it keeps a non-zero size.
				Return New Size(20, 20)
			End If
			Dim oSubSize As Size
			Select Case Me.oLayoutType
				Case StackLayoutType.Vertical
					Dim oWidget As WidgetBase
					For Each oWidget In Me.oChildren
						If Not Me.IsFixedWidget(oWidget) Then
							oSubSize = oWidget.GetPreferedSize(g)
							oSize.Width = Math.Max(oSize.Width, oSubSize.Width)
							' Spacing is added after every child, including the last. For example,
							' heights 10 and 12 with spacing 4 give 30.
							oSize.Height += oSubSize.Height + Me.iItemSpacing
						End If
					Next

					'left to right
				Case StackLayoutType.HorizontalLtoR
					Dim oWidget As WidgetBase
					For Each oWidget In Me.oChildren
						If Not Me.IsFixedWidget(oWidget) Then
							oSubSize = oWidget.GetPreferedSize(g)
							oSize.Height = Math.Max(oSize.Height, oSubSize.Height)
							oSize.Width += oSubSize.Width + Me.iItemSpacing
						End If
					Next
			End Select

			' Padding and margin are added once per axis, after all children are summed.
			oSize.Width += Me.oPadding.Horizontal + Me.oMargin.Horizontal
			oSize.Height += Me.oPadding.Vertical + Me.oMargin.Vertical

			Return oSize
		End Function

		''' <summary>
		''' Fired when the background of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
			e.Renderer.DrawDefaultBackground(e.Graphics, Me)
		End Sub

		''' <summary>
		''' Fired when the foreground of the widget needs to be painted.
		''' </summary>
		''' <param name="e">Holds the graphics context.</param>
		Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
			Me.DrawBorder(e)
		End Sub

	End Class
End Namespace
