Imports System.Text
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Design

Imports Dalletro.Forms.Widgets.Animation

Namespace Widgets

<Widget(False), DefaultProperty("Text"), DesignTimeVisible(False)> _
<ToolboxItem(False)> _
<Designer(GetType(WidgetBaseDesigner))> _
Partial Public MustInherit Class WidgetBase
	Inherits Component
	Implements IAnimatedObject
	Implements ICloneable
	Implements IBindableComponent
	Implements IDropTarget

#Region "Events  - Click or touch"

	''' <summary>
	''' Occurs when the widget is clicked.
	''' </summary>
	Public Event Click As ClickEventHandler
	''' <summary>
	''' Handlers receive Nothing as the event arguments, not EventArgs.Empty.
	''' </summary>
	Friend Overridable Sub PerformClick()
		RaiseEvent Click(Me, Nothing)
	End Sub
#End Region

#Region "Events - Redered"

	Public Delegate Sub DrawEventHandler(sender As Object, e as DrawEventArgs)

	''' <summary>
	''' Occurs when the user need to draw something on the background.
	''' </summary>
	''' <remarks>Developpers can override <see cref="OnDrawBackground"/> instead of subscribing to this event.</remarks>
	Public Event DrawBackground As DrawEventHandler

	''' <summary>
	''' Occurs when the user need to draw something on the foreground.
	''' </summary>
	''' <remarks>Developpers can override <see cref="OnDrawForeground"/> instead of subscribing to this event.</remarks>
	Public Event DrawForeground As DrawEventHandler

	''' <summary>
	''' VB events can only be raised by the class that declares them. These wrappers let derived
	''' widgets raise the draw events.
	''' </summary>
	Protected Overridable Sub RaiseDrawBackground(sender As Object, e As DrawEventArgs)
		RaiseEvent DrawBackground(sender, e)
	End Sub

	Protected Overridable Sub RaiseDrawForeground(sender As Object, e As DrawEventArgs)
		RaiseEvent DrawForeground(sender, e)
	End Sub
#End Region

#Region "Events  - Miscellaneous"

	''' <summary>
	''' Occurs when the value of the Enabled property changes.
	''' </summary>
	Public Event EnabledChanged As EventHandler

	''' <summary>
	''' Occurs when the value of the Visible property changes.
	''' </summary>
	Public Event VisibleChanged As EventHandler

	Protected Overridable Sub OnEnabledChanged()
	End Sub

	''' <summary>
	''' Called when the value of the Visible property changes.
	''' </summary>
	Protected Overridable Sub OnVisibleChanged()
	End Sub

	''' <summary>
	''' This lets derived classes raise EnabledChanged, which they cannot raise themselves.
	''' </summary>
	Protected Sub RaiseOnEnabledChanged()
		RaiseEvent EnabledChanged(Me, EventArgs.Empty)
	End Sub
#End Region

#Region "Events  - Drag & Drop"

	''' <summary>
	''' Occurs when a drag-and-drop operation is completed.
	''' </summary>
	Public Event DragDrop As DragEventHandler

	''' <summary>
	''' Occurs when an object is dragged over the widget's bounds.
	''' </summary>
	Public Event DragOver As DragEventHandler

	''' <summary>
	''' Occurs when an object is dragged into the widget's bounds.
	''' </summary>
	Public Event DragEnter As DragEventHandler

	''' <summary>
	''' Occurs when an object is dragged out of the widget's bounds.
	''' </summary>
	Public Event DragLeave As DragEventHandler

	Public Sub OnDragDrop(ByVal e As DragEventArgs) Implements IDropTarget.OnDragDrop
		RaiseEvent DragDrop(Me, e)
	End Sub

	Public Sub OnDragEnter(ByVal e As DragEventArgs) Implements IDropTarget.OnDragEnter
		RaiseEvent DragEnter(Me, e)
	End Sub

	Public Sub OnDragLeave(ByVal e As EventArgs) Implements IDropTarget.OnDragLeave
		' A drop target's leave carries plain EventArgs: handlers then receive Nothing.
		RaiseEvent DragLeave(Me, TryCast(e, DragEventArgs))
	End Sub

	Public Sub OnDragOver(ByVal e As DragEventArgs) Implements IDropTarget.OnDragOver
		RaiseEvent DragOver(Me, e)
	End Sub
#End Region

#Region "Events - Mouse & KBD"

	''' <summary>
	''' Occurs when the a mouse button is pressed down.
	''' </summary>
	Public Event MouseDown As MouseEventHandler

	''' <summary>
	''' Occurs when a mouse button is released.
	''' </summary>
	Public Event MouseUp As MouseEventHandler

	''' <summary>
	''' Occurs when the pointer is moved over the widget.
	''' </summary>
	Public Event MouseMove As MouseEventHandler

	''' <summary>
	''' Occurs when the mouse wheel is rotated.
	''' </summary>
	Public Event MouseWheel As MouseEventHandler

	''' <summary>
	''' Occurs when a key is pressed down while the user is over the widget.
	''' </summary>
	Public Event KeyDown As KeyEventHandler

	''' <summary>
	''' Occurs when a key is released while the control has focus.
	''' </summary>
	Public Event KeyUp As KeyEventHandler

	''' <summary>
	''' Occurs when the user is pressing and releasing a key. 
	''' </summary>
	Public Event KeyPress As KeyPressEventHandler
#End Region

#Region "Events  - Focus"

	''' <summary>
	''' Occurs when the widget receives focus.
	''' </summary>
	Public Event GotFocus As EventHandler
	''' <summary>
	''' Occurs when the control loses focus.
	''' </summary>
	Public Event LostFocus As EventHandler
#End Region

#Region "Events   - Custom"

	''' <summary>
	''' Occurs when the widget state changes.
	''' </summary>
	''' <remarks><see cref="WidgetState"/></remarks>
	Public Event StateChanged As EventHandler

#End Region

#Region "Types"

	''' <summary>
	''' Classes using this type must supports serialization.
	''' </summary>
	<Serializable()> _
	Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Constructors"

	Public Sub New()
		MyBase.New()
		' DefaultSize is overridable and is read here in the base constructor, so a derived
		' override runs before the derived class's own field initializers and constructor body. An
		' override must not depend on instance fields that the derived constructor sets.
		oBounds.Size = DefaultSize
		iWidth = oBounds.Width
		iHeight = oBounds.Height
		' Padding and margin start at their defaults, which designer code leaves out.
		oPadding = DefaultPadding
		oMargin = DefaultMargin
		Me.oBackColor = Color.White
	End Sub
#End Region

#Region "Properties"

	Protected bSelected As Boolean

	Public Property Selected As Boolean
		Get
			Return bSelected
		End Get
		Set
			' The widget is repainted only when the value actually changes.
			If bSelected <> value Then
				bSelected = value
				Invalidate()
			End If
		End Set
	End Property

	Protected oContextMenu As ContextMenu

	<Description("Gets or sets the ContextMenu associated to the widget.")> _
	Public Property ContextMenu() As ContextMenu
		Get
			Return Me.oContextMenu
		End Get
		Set(ByVal value As ContextMenu)
			Me.oContextMenu = value
		End Set
	End Property

	Protected oCurrentAnimation As Animation.AnimationBase

	<Browsable(False),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property CurrentAnimation() As Animation.AnimationBase Implements IAnimatedObject.CurrentAnimation
		Get
			Return oCurrentAnimation
		End Get
		Set(ByVal value As Animation.AnimationBase)
			oCurrentAnimation = value
		End Set
	End Property

	Protected bShowBorder As Boolean = True
	<DefaultValue(True)> _
	<Category("Appearance")> _
	<Description("Indicates whether the border of widget should be shown.")> _
	Public Overridable Property ShowBorder() As Boolean
		Get
			Return bShowBorder
		End Get
		Set(ByVal value As Boolean)
			' Every assignment repaints, even when the value is unchanged.
			bShowBorder = value
			Invalidate()
		End Set
	End Property

	Protected bAutoSize As Boolean = True

	Protected oBoundsWithoutMargins As System.Drawing.Rectangle

	Protected oBoundsWithoutPadding As System.Drawing.Rectangle
	''' <summary>
	'''  Gets the bounds of this widget, without the defined padding space.
	''' </summary>
	<Browsable(False)> _
	Public ReadOnly Property BoundsWithoutPadding As System.Drawing.Rectangle
		Get
			Return oBoundsWithoutPadding
		End Get
	End Property

	''' <summary>
	'''  Gets the bounds of this widget, without the defined margin space.
	''' </summary>
	<Browsable(False)> _
	Public ReadOnly Property BoundsWithoutMargin() As System.Drawing.Rectangle
		Get
			Return oBoundsWithoutMargins
		End Get
	End Property

	Protected oState As WidgetState = WidgetState.Normal

	''' <summary>
	''' Gets the current state of this widget.
	''' </summary>
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property State As WidgetState
		Get
			Return oState
		End Get
		Set
			' Assigning the same state again neither repaints nor raises StateChanged.
			If oState <> value Then
				oState = value
				Invalidate
				RaiseStateChanged()
			End If
		End Set
	End Property

#Region "SuperToolTip"

	Protected oToolTip As SuperToolTipItem

	''' <summary>
	''' Gets or sets the super tooltip associated to the widget.
	''' </summary>
	<System.ComponentModel.Description("Gets or sets the super tooltip associated to the widget.")> _
	<DefaultValue(GetType(SuperToolTipItem), Nothing)> _
	Public Overridable Property ToolTip() As SuperToolTipItem
		Get
			Return oToolTip
		End Get
		Set(ByVal value As SuperToolTipItem)
			oToolTip = value
		End Set
	End Property

	Friend Function IsHot() As Boolean
		Return bHot
	End Function
#End Region

#Region "Properties - Layout"

	Protected oMargin As System.Windows.Forms.Padding
	Protected oPadding As System.Windows.Forms.Padding

	<Browsable(False)> _
	Public Overridable ReadOnly Property DefaultPadding As System.Windows.Forms.Padding
		Get
			' A new Padding is returned on every call. Overrides change the value
			' ShouldSerializePadding compares against.
			Return New System.Windows.Forms.Padding(2)
		End Get
	End Property

	<Browsable(False)> _
	Public Overridable ReadOnly Property DefaultMargin As System.Windows.Forms.Padding
		Get
			Return New System.Windows.Forms.Padding(0)
		End Get
	End Property

	<Browsable(False)> _
	Public Overridable ReadOnly Property DefaultSize As System.Drawing.Size
		Get
			Return New System.Drawing.Size(100, 100)
		End Get
	End Property

	<Browsable(False)> _
	Public Overridable ReadOnly Property MinimumSize As System.Drawing.Size
		Get
			Return New System.Drawing.Size(20, 20)
		End Get
	End Property

	<Category("Layout")> _
	<Description("The padding around the widget.")> _
	Public Overridable Property Padding As System.Windows.Forms.Padding
		Get
			Return oPadding
		End Get
		Set(ByVal value As System.Windows.Forms.Padding)
			' Only a real change triggers a layout pass.
			If oPadding <> value Then
				oPadding = value
				Me.Layout()
			End If
		End Set
	End Property

	<Description("The margin around the widget.")> _
	<Category("Layout")> _
	Public Overridable Property Margin As System.Windows.Forms.Padding
		Get
			Return oMargin
		End Get
		Set(ByVal value As System.Windows.Forms.Padding)
			If oMargin <> value Then
				oMargin = value
				Me.Layout()
			End If
		End Set
	End Property

	Protected bFocused As Boolean = False

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<Browsable(False)> _
	Public ReadOnly Property Focused As Boolean
		Get
			Return bFocused
		End Get
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<Browsable(False)> _
	Public ReadOnly Property IsInheritedVisible As Object
		Get
			' A hidden widget is hidden whatever its containers say. Otherwise visibility is the
			' container chain's visibility, and a widget with no container uses its own flag.
			If Not bVisible Then
				Return False
			End If
			If oContainer Is Nothing Then
				Return True
			End If
			Return oContainer.IsInheritedVisible
		End Get
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overridable ReadOnly Property IsInheritedEnabled As Object
		Get
			' The same rule as IsInheritedVisible, applied to Enabled.
			If Not bEnabled Then
				Return False
			End If
			If oContainer IsNot Nothing Then
				Return oContainer.IsInheritedEnabled
			End If
			Return True
		End Get
	End Property
#End Region
#End Region

#Region "Properties - Animation"

	''' <summary>
	''' ParentContainer Type can differ from Container type whereas Container is the 
	''' object which can have children whereas ParentContainer is the owner of this
	''' instance (can be null).
	''' </summary>
	Protected oContainer As ContainerBase
	
	''' <summary>
	''' Indicates the instance of the containers owning this widget.
	''' </summary>
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property ParentContainer() As ContainerBase
		Get
			Return Me.oContainer
		End Get
		Set(ByVal Value As ContainerBase)
			oContainer = Value
		End Set
	End Property

	Protected oSurface As HostSurfaceBase
	''' <summary>
	''' Gets the object that presents the surface on which the widget is being 
	''' hosted.
	''' </summary>
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overridable Property HostSurface() As Control
		Get
			Return Me.oSurface
		End Get
		Set(ByVal Value As Control)
			oSurface = CType(Value, HostSurfaceBase)
		End Set
	End Property

#End Region

#Region "Properties - Overhead"

	''' <summary>
	''' Indicates the bouds of the widget within its container.
	''' </summary>
	<Browsable(False)> _
	<Description("Indicates the bouds of the widget within its container.")> _
	Public ReadOnly Property Bounds() As System.Drawing.Rectangle
		Get
			Return oBounds
		End Get
	End Property

	Protected oBounds As Rectangle

	Protected iX As Integer
	Protected iY As Integer
	Protected iWidth As Integer
	Protected iHeight As Integer
	Protected oInternalBounds As Rectangle

	Protected bVisible As Boolean = True

	''' <summary>
	''' Indicates whether the widget is visible.
	''' </summary>
	<System.ComponentModel.Category("Behavior")> _
	<System.ComponentModel.DefaultValue(True)> _
	<System.ComponentModel.Description("Indicates whether the widget is visible.")> _
	Public Property Visible() As Boolean
		Get
			Return bVisible
		End Get
		Set(ByVal Value As Boolean)
			' The repaint is requested before anything is notified. The public VisibleChanged
			' event fires before the OnVisibleChanged override.
			If Value <> bVisible Then
				bVisible = Value
				Invalidate()

				RaiseEvent VisibleChanged(Me, EventArgs.Empty)
				OnVisibleChanged()
			End If

		End Set
	End Property

	Protected bEnabled As Boolean = True

	''' <summary>
	''' Property for being able to desactivate a component. 
	''' </summary>
	<System.ComponentModel.Description("Indicates whether the widget is enabled.")> _
	<System.ComponentModel.Category("Behavior")> _
	<System.ComponentModel.DefaultValue(True)> _
	Public Overridable Property Enabled() As Boolean
		Get
			Return bEnabled
		End Get
		Set(ByVal Value As Boolean)
			' The order here is the reverse of Visible: the OnEnabledChanged override runs before
			' the EnabledChanged event.
			If Value <> bEnabled Then
				bEnabled = Value
				Invalidate()
				OnEnabledChanged()
				RaiseOnEnabledChanged()
			End If
		End Set
	End Property

	Protected oForeColor As Color
	<System.ComponentModel.Description("Indicate the text color of the widget.")> _
	<System.ComponentModel.Category("Appearance")> _
	<System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
	Public Property ForeColor As Color
		Get
			Return oForeColor
		End Get
		Set
			oForeColor = value
		End Set
	End Property

	Protected oBackColor As Color
	<System.ComponentModel.Description("Indicates the color used to paint the background of the widget.")> _
	<System.ComponentModel.Category("Appearance")> _
	Public Overridable Property BackColor() As Color
		Get
			Return oBackColor
		End Get
		Set(ByVal value As Color)
			If Me.oBackColor <> value Then
				oBackColor = value
				Me.Invalidate()
			End If
		End Set
	End Property

	Friend Overridable Sub OnPreRender()
	End Sub

	Friend Overridable Sub OnPostRender()
	End Sub

	Protected iIndex As Integer

	Protected oFont As System.Drawing.Font

	<Description("Gets or sets the font of the widget.")> _
	<Category("Appearance")> _
	Public Property Font() As System.Drawing.Font
		Get

			' Font resolution goes from this widget's own font, to the container's, to the
			' surface's. A widget with neither a container nor a surface returns Nothing, so text
			' measuring must not be called before the widget is hosted.
			If oFont Is Nothing Then
				If Not oContainer Is Nothing Then
					Return oContainer.Font
				ElseIf Not oSurface Is Nothing Then
					Return oSurface.Font
				Else
					Return Nothing
				End If
			Else
				Return Me.oFont
			End If

		End Get
		Set(ByVal value As System.Drawing.Font)
			oFont = value
			Layout()
		End Set
	End Property

	Protected oImage As Bitmap
	<Category("Appearance")> _
	<Description("Gets or sets the image of the widget.")> _
	Public Overridable Property Image() As Bitmap
		Get
			Return Me.oImage
		End Get
		Set(ByVal value As Bitmap)
			' The bitmaps are compared by reference. Assigning the same instance again after
			' editing its pixels does not recalculate the preferred size.
			If value IsNot oImage Then
				Me.oImage = value
				Me.PreferedSizeChanging()
			End If
		End Set
	End Property

	Protected sText As String
	<Description("Gets or sets the text of the widgets.")> _
	<Localizable(True)> _
	<Category("Appearance")> _
	<Bindable(True)> _
	Public Overridable Property Text() As String
		Get
			Return sText
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and "" as equal, so switching between them
			' triggers no size change.
			If Value <> sText Then
				sText = Value
				PreferedSizeChanging()
			End If
		End Set
	End Property

	Protected oTag As Object
	<TypeConverterAttribute(GetType(StringConverter))> _
	<DefaultValue(DirectCast(Nothing, String))> _
	<Bindable(True)> _
	<Category("Data")> _
	Public Property Tag() As Object
		Get
			Return oTag
		End Get
		Set(ByVal value As Object)
			Me.oTag = value
		End Set
	End Property

#End Region

#Region "Properties - Bounds"

	<Category("Layout")> _
	<Description("Gets or sets the location of the upper-left corner of the widget relative to the upper-left corner of its container. ")> _
	Public Property Location As Point
		Get
			Return oBounds.Location
		End Get
		Set(ByVal value As Point)
			' Each bounds setter passes the current values for the parts it does not change, along
			' with the BoundsSpecified flag for the part it does.
			SetBounds(value.X, value.Y, oBounds.Width, oBounds.Height, BoundsSpecified.Location)
		End Set
	End Property

	<Description("Gets or sets the size of the widget.")> _
	<Category("Layout")> _
	Public Property Size As System.Drawing.Size
		Get
			Return oBounds.Size
		End Get
		Set(ByVal value As System.Drawing.Size)
			SetBounds(oBounds.X, oBounds.Y, value.Width, value.Height, BoundsSpecified.Size)
		End Set
	End Property

	<Description("Gets or sets the distance between the top edge of the widtet and the top edge of its container.")> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<Browsable(False)> _
	Public Property Top As Integer
		Get
			Return oBounds.Top
		End Get
		Set(ByVal value As Integer)
			SetBounds(oBounds.X, value, oBounds.Width, oBounds.Height, BoundsSpecified.Y)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<Browsable(False)> _
	<Description("Gets or sets the distance between the left edge of the widtet and the left edge of its container.")> _
	Public Property Left As Integer
		Get
			Return oBounds.Left
		End Get
		Set(ByVal value As Integer)
			SetBounds(value, oBounds.Top, oBounds.Width, oBounds.Height, BoundsSpecified.X)
		End Set
	End Property

	<Description("Gets or sets the width of the widget.")> _
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Width As Integer
		Get
			Return oBounds.Width
		End Get
		Set(ByVal value As Integer)
			SetBounds(oBounds.Left, oBounds.Top, value, oBounds.Height, BoundsSpecified.Width)
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<Description("Gets or sets the height of the widget.")> _
	<Browsable(False)> _
	Public Property Height As Integer
		Get
			Return oBounds.Height
		End Get
		Set(ByVal value As Integer)
			SetBounds(oBounds.Left, oBounds.Top, oBounds.Width, value, BoundsSpecified.Height)
		End Set
	End Property

	''' <summary>
	''' Sets the bounds the widget asks for. A docked widget is placed again by its container.
	''' </summary>
	Public Sub SetBounds(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
		SetBoundsCore(x, y, width, height, specified)
		If oDock <> DockStyle.None AndAlso oContainer IsNot Nothing Then
			oContainer.Layout()
		End If
	End Sub

	''' <summary>
	''' Places the widget. The specified parts are also kept as its own bounds (InternalX,
	''' InternalY, InternalWidth, InternalHeight), which a layout passing None leaves as they are.
	''' </summary>
	Public Overridable Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
		If (specified And BoundsSpecified.X) <> 0 Then iX = x
		If (specified And BoundsSpecified.Y) <> 0 Then iY = y
		If (specified And BoundsSpecified.Width) <> 0 Then iWidth = width
		If (specified And BoundsSpecified.Height) <> 0 Then iHeight = height
		Dim bResized As Boolean = oBounds.Width <> width OrElse oBounds.Height <> height
		' The old area is repainted too, so nothing is left behind when the widget moves.
		Invalidate()
		oBounds = New Rectangle(x, y, width, height)
		CalculateBounds()
		If bResized Then
			OnResize()
		Else
			Invalidate()
		End If
	End Sub

	''' <summary>
	''' Computes the bounds without margins and without padding, in the same coordinates as
	''' oBounds.
	''' </summary>
	Protected Overridable Sub CalculateBounds()
		oBoundsWithoutMargins = New Rectangle(oBounds.X + oMargin.Left, oBounds.Y + oMargin.Top, oBounds.Width - oMargin.Horizontal, oBounds.Height - oMargin.Vertical)
		oBoundsWithoutPadding = New Rectangle(oBoundsWithoutMargins.X + oPadding.Left, oBoundsWithoutMargins.Y + oPadding.Top, oBoundsWithoutMargins.Width - oPadding.Horizontal, oBoundsWithoutMargins.Height - oPadding.Vertical)
	End Sub

	<Browsable(False)> _
	Public ReadOnly Property InternalX As Integer
		Get
			Return iX
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property InternalY As Integer
		Get
			Return iY
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property InternalHeight As Integer
		Get
			Return iHeight
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property InternalWidth As Integer
		Get
			Return iWidth
		End Get
	End Property

#End Region

#Region "Properties - Focus"

	<Browsable(False)> _
	Public Overridable ReadOnly Property CanFocus() As Boolean
		Get
			Return True
		End Get
	End Property

	Protected bTabStop As Boolean = True
	<Description("Indicates whether the widget can receive focus using the TAB key.")> _
	<DefaultValue(True)> _
	Public Property TabStop As Boolean
		Get
			Return Me.bTabStop
		End Get
		Set
			Me.bTabStop = value
		End Set
	End Property

	''' <summary>
	''' Used for serialization. 
	''' </summary>
	''' <remarks>tabIndex property has to be exposed because removing it causes a bug with the serialisation engine in .
	''' Net 2</remarks>
	Protected iTabIndex As Integer = -1
	''' <summary>
	''' The default of -1 means no tab order has been set.
	''' </summary>
	<Description("Gets or sets the tab order of the widget within its container.")> _
	<DefaultValue(-1), Category("Behavior")> _
	Public Property TabIndex() As Integer
		Get
			Return iTabIndex
		End Get
		Set(ByVal Value As Integer)
			iTabIndex = Value
		End Set
	End Property

	Protected oDock As DockStyle = DockStyle.None
	<DefaultValue(GetType(DockStyle), "None")> _
	<Description("Gets or sets which edge of the parent container the widget is docked to.")> _
	<Category("Layout")> _
	Public Overridable Property Dock As DockStyle
		Get
			Return oDock
		End Get
		Set(value As DockStyle)
			' Docking is carried out by the container, so the container is laid out again, not
			' this widget. With no container the value is only stored.
			If Me.oDock <> value Then
				Me.oDock = value
				If Not oContainer Is Nothing Then
					oContainer.Layout()
				End If
			End If
		End Set
	End Property

	Friend Overridable Function GetKeyTipPosition() As KeyTipPosition
		Return KeyTipPosition.DependingOfTheTop
	End Function

	Protected bHot As Boolean = False

#End Region

#Region "Keyboard"

	''' <summary>
	''' The base widget treats no character as input. Derived widgets override this to receive typed
	''' characters.
	''' </summary>
	Protected Friend Overridable Function IsInputChar(ByVal charCode As Char) As Boolean
		Return False
	End Function

	''' <summary>
	''' The base widget treats no key as input. Derived widgets override this to receive navigation
	''' keys.
	''' </summary>
	Protected Friend Overridable Function IsInputKey(ByVal keyData As Keys) As Boolean
		Return False
	End Function

	Protected Friend Overridable Sub OnKeyDown(ByVal e As KeyEventArgs)
		RaiseEvent KeyDown(Me, e)
	End Sub

	Protected Friend Overridable Sub OnKeyPress(ByVal e As KeyPressEventArgs)
		RaiseEvent KeyPress(Me, e)
	End Sub

	Protected Friend Overridable Sub OnKeyUp(ByVal e As KeyEventArgs)
		RaiseEvent KeyUp(Me, e)
	End Sub

#End Region

#Region "State"

	Protected Overridable Sub OnStateChanged(ByVal oChange As AnimationEvent)
	End Sub

	Protected Overridable Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
		Dim oOldState As WidgetState = oState
		oState = oNewState
		' StateChanged handlers receive Nothing as e. oState is already updated when they run.
		RaiseEvent StateChanged(Me, Nothing)
	End Sub

	''' <summary>
	''' This lets derived classes raise StateChanged without changing oState.
	''' </summary>
	Protected Sub RaiseStateChanged()
		RaiseEvent StateChanged(Me, Nothing)
	End Sub

#End Region

#Region "Properties - Databindings"

	Protected oBindingContext As BindingContext

	''' <summary>
	''' Gets or sets the binding context to the widget.
	''' </summary>
	''' <value>A <see cref="BindingContext"/> value that represents the binding context to the control.</value>
	<Browsable(False)>
	Public Property BindingContext As BindingContext Implements IBindableComponent.BindingContext
		Get
			' When no context is assigned, each widget creates its own BindingContext on first
			' access. It is not taken from the container.
			If Me.oBindingContext Is Nothing Then
				Me.oBindingContext = New BindingContext
			End If
			Return Me.oBindingContext
		End Get
		Set(ByVal value As BindingContext)
			Me.oBindingContext = value
		End Set
	End Property

	Protected oDataBindings As ControlBindingsCollection

	''' <summary>
	''' Gets the collection of data-binding objects for the control.
	''' </summary>
	''' <value>
	''' A <see cref="ControlBindingsCollection"/> value that represents the collection of data-binding objects for the control.
	''' </value>
	Public ReadOnly Property DataBindings As ControlBindingsCollection Implements IBindableComponent.DataBindings
		Get
			If Me.oDataBindings Is Nothing Then
				' The collection is created on first access with this widget as the bindable
				' owner.
				Me.oDataBindings = New ControlBindingsCollection(Me)
			End If
			Return Me.oDataBindings
		End Get
	End Property

#End Region

#Region "Behaviors"

	''' <summary>
	''' Determines whether the component can receive the focus
	''' </summary>
	Public Function CanSelect() As Boolean
		' This checks the same flags as Focus, but without needing a surface.
		If Not Me.CanFocus Then Return False

		If Not bVisible OrElse Not bEnabled Then Return False

		Return True
	End Function

	''' <summary>
	''' Called when the property or properies affecting the preferred size are changing.
	''' </summary>
	''' <remarks>This method is called automatically prior to setting a property that affects the preferred size. If the bounds are compliant, no layout action is taken. 
	''' Otherwise, the layout is performed using the default transition, eventually animated.
	''' Widgets should override this method in order to handle the following points:
	''' <list type="bullet">
	''' <item>They should act differently when the layout is not automatically managed.</item>
	''' <item>They should not change the bounds of the widget if it doesn't belong to a manager.</item>
	''' </list>
	''' </remarks>
	Protected Overridable Sub PreferedSizeChanging()
		' When the container computes its children's layout, a size change is passed up so the
		' container can rearrange every child. Otherwise only this widget is laid out again.
		If Not oContainer Is Nothing AndAlso oContainer.ChildrenLayoutImposed Then
			oContainer.PreferedSizeChanging()
		Else
			Layout()
		End If
	End Sub
#End Region

#Region "Quick Access Key"

	Protected sQuickAccessKey As String

	<DefaultValue(GetType(String), "")> _
	<Description("The Quick Access Key of the widget.")> _
	Public Overridable Property QuickAccessKey As String
		Get
			If String.IsNullOrEmpty(sQuickAccessKey) Then
				Return String.Empty
			End If
			Return sQuickAccessKey
		End Get
		Set(ByVal value As String)
			' Nothing is stored as an empty string, and the getter also returns empty for Nothing.
			' Callers never see Nothing.
			If value Is Nothing Then
				sQuickAccessKey = String.Empty
			Else
				' At most two characters are allowed; an empty string is accepted. The length is
				' checked before upper-casing, and the stored value is always upper case, so "ab"
				' is kept as "AB".
				If value.Length > 2 Then
					Throw New ArgumentException(StringDecryptor.GetString(262907856))
				End If
				sQuickAccessKey = value.ToUpper()
			End If
		End Set
	End Property

	Friend Overridable Function GetQuickAccessKeyBounds() As Rectangle
		' The key tip is 16 pixels tall, and 2 pixels wider than the measured text. It is centred
		' on the widget. For bounds (10,20,100,40) and a text width of 14, the key width is 16 and
		' the result is (52,32,16,16).
		Dim iKeyWidth As Integer = TextRenderer.MeasureText(QuickAccessKey, Font).Width + 2
		Dim oRect As Rectangle = BoundsInSurface
		' CInt rounds .5 to the nearest even number. With a width of 101, the left edge is
		' 10+50.5-8 = 52.5, which becomes 52.
		Return New Rectangle(CInt(oRect.Left + oRect.Width / 2 - iKeyWidth / 2), CInt(oRect.Top + oRect.Height / 2 - 8), iKeyWidth, 16)
	End Function

	Public Overridable Sub QuickActivate()
	End Sub

#End Region

#Region "Properties - Animation"

	<Browsable(False)> _
	Public ReadOnly Property BoundsInSurface As Rectangle
		Get
			' A widget with no container already has its oBounds in surface coordinates. A nested
			' widget adds its own offset to its parent's surface bounds, which walks up the whole
			' container chain.
			If oContainer Is Nothing Then
				Return oBounds
			End If
			Dim oParentBounds As Object = oContainer.BoundsInSurface
			Return New Rectangle(CInt(CallByName(oParentBounds, StringDecryptor.GetString(262907449), CallType.Get) + oBounds.X), CInt(CallByName(oParentBounds, StringDecryptor.GetString(262907393), CallType.Get) + oBounds.Y), oBounds.Width, oBounds.Height)
		End Get
	End Property

	''' <summary>
	''' Invalidates a portion of widget relatively to the surface it is hosted on.
	''' </summary>
	''' <param name="oRect">The Rectangle to invalidate.</param>
	''' <remarks>This method is a convenient way for widgets to avoid useless repaint operations.</remarks>
	Public Overridable Sub InvalidateWidgetRect(oRect As System.Drawing.Rectangle)
		If oSurface Is Nothing Then
			Return
		End If
		Dim oLocation As Point = Me.BoundsInSurface.Location
		oRect.Offset(oLocation.X, oLocation.Y)
		oSurface.Invalidate(oRect)
	End Sub

	''' <summary>
	''' Invalidates widget's bounds thus causing a paint message to be sent to the surface.
	''' </summary>
	''' <remarks>The widget may extend beyond its bounds if its <see cref="DesignMode"/> is True in order to paint the adornments.</remarks>
	Public Overridable Sub Invalidate() Implements IAnimatedObject.Invalidate
		If Not Me.oSurface Is Nothing Then
			Dim oRect As Rectangle = BoundsInSurface
			If DesignMode Then
				' Adornments are painted just outside the widget. The repainted area grows by 5
				' pixels on each side, which is more than the 3-pixel hit margin, so nothing
				' painted there is left behind.
				oRect.Inflate(5, 5)
				oSurface.Invalidate(oRect)
			Else
				oSurface.Invalidate(oRect)
			End If
		End If
	End Sub

	''' <summary>
	''' Causes the widget to gain focus. The widget will gain acces to the keyboard.
	''' </summary>
	Public Sub Focus()
		' Only this widget's own Enabled and Visible flags are checked, not those it inherits from
		' containers. Without a surface the call does nothing.
		If Me.CanFocus AndAlso bEnabled AndAlso bVisible AndAlso Not oSurface Is Nothing Then
			oSurface.SetFocusedWidget(Me)
		End If
	End Sub

	''' <summary>
	''' Called when the widget has got the focus.
	''' </summary>
	Protected Friend Overridable Sub OnGotFocus()
		' The flag is set before Invalidate so the repaint draws the focused look. Handlers then
		' receive Nothing as e.
		bFocused = True
		Invalidate()
		RaiseEvent GotFocus(Me, Nothing)
	End Sub

	''' <summary>
	''' Called when the widget has lost the focus.
	''' </summary>
	Protected Friend Overridable Sub OnLostFocus()
		' The flag is cleared before Invalidate so the repaint draws the unfocused look.
		bFocused = False
		Invalidate()
		RaiseEvent LostFocus(Me, Nothing)
	End Sub

	''' <summary>
	''' Called wehn the size of the widget changes.
	''' </summary>
	Protected Friend Overridable Sub OnResize()
		Layout()
	End Sub

	''' <summary>
	''' Forces the widget to invalidate and recalculate its bounds.
	''' </summary>
	''' <remarks>This call is a replacement for <see cref="Invalidate"/> which is used when the bounds of the widget is externally changed.</remarks>
	Protected Friend Overridable Sub Layout()
		' Layout only marks the widget dirty and repaints. The real measuring happens later in
		' OnPaint, because InternalLayout needs the surface's Graphics.
		bLayoutNeeded = True
		Invalidate()
	End Sub

	''' <summary>
	''' The returned preferred size is in client coordinates.
	''' </summary>
	''' <param name="g">Graphics</param>
	Public Overridable Function GetPreferedSize(ByVal g As Graphics) As Size
		' This is the base fallback size. Widgets with content are expected to return their
		' measured size.
		Return New Size(20, 10)
	End Function

	Protected bLayoutNeeded As Boolean = True

	Protected Overridable Sub InternalLayout(ByVal g As Graphics)
		' The base layout only recalculates bounds. Derived widgets that measure content with g
		' override this.
		CalculateBounds()
	End Sub

	''' <summary>
	''' Determines whether a point is inside the coordinates of the widget.
	''' </summary>
	''' <param name="oPt">Coordinates of the point to test for in the client coordinates of the widget.</param>
	''' <returns>True if the point is inside the coordinates of the widget, False otherwise.</returns>
	Protected Friend Overridable Function GetHitTest(ByVal oPt As Point) As Boolean
		If DesignMode Then
			' The point is compared with BoundsInSurface, so it must be in surface coordinates. In
			' design mode the hit area grows by 3 pixels on each side so the adornments around the
			' edge can be grabbed.
			Dim oRect As System.Drawing.Rectangle = Me.BoundsInSurface
			oRect.Inflate(3, 3)
			Return oRect.Contains(oPt)
		Else
			Return Me.BoundsInSurface.Contains(oPt)
		End If
	End Function

	Protected Friend Overridable Function GetHitTestTranslated(ByVal oPt As Point) As Boolean
		' This test uses oBounds, so the point must be in the container's coordinates. When the
		' point is outside, the widget is hidden, or the widget is disabled outside design mode,
		' the function returns the Boolean default, False.
		If oBounds.Contains(oPt) And Visible Then

			If DesignMode OrElse Enabled Then
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Called when the mouse wheel revolves.
	''' </summary>
	''' <param name="e">A <see cref="System.Windows.Forms.MouseEventArgs"/> objects that contains the event data.</param>
	Protected Friend Overridable Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
		RaiseEvent MouseWheel(Me, e)
	End Sub

	Private uiMgr As ToolkitManager
	Private Function GetToolkitManager() As ToolkitManager
		' The ToolkitManager instance is fetched once and cached for this widget.
		If uiMgr Is Nothing Then uiMgr = ToolkitManager.GetInstance
		Return uiMgr
	End Function

#Region "Events - Mouse"

	Protected oMouseDownLocation As Point = Point.Empty
	Protected Friend bIsDragging As Boolean = False

#Region "Hot tracking"

	''' <summary>
	''' When the mouse capture is released while the widget is hot, Me.bHot is set to False. This is done for beeing sure
	''' that the control looks normal when it looses the focus. This scenario occurs for instance when a modal window or a menu is displayed.
	''' </summary>
	Protected Friend Overridable Sub OnMouseCaptureChanged(bCapture As Boolean)
		' Losing mouse capture while hot, for example when a modal window or a menu opens, drops
		' the widget back to Normal and hides its tooltip. Without this the widget would keep its
		' hot look.
		If Not bCapture And bHot Then
			If Not oToolTip Is Nothing Then
				GetToolkitManager.PopupManager.UpdateTooltip(Nothing)
			End If
			bHot = False
			OnStateChangedInternal(WidgetState.Normal)
		End If
	End Sub

	Protected Friend Overridable Sub OnMouseEnter()
	End Sub

	Protected Friend Overridable Sub OnMouseLeave()
		' The tooltip is hidden on leave even if the widget was never hot.
		If Not oToolTip Is Nothing Then
			GetToolkitManager.PopupManager.UpdateTooltip(Nothing)
		End If

		If bHot Then
			bHot = False
			OnStateChangedInternal(WidgetState.Normal)
		End If
	End Sub

#End Region

	''' <summary>
	''' Called when the mouse moves.
	''' </summary>
	''' <param name="e">The event data.</param>
	Protected Friend Overridable Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
		Dim dragSize As Size
		If e.Button <> MouseButtons.None AndAlso Not bIsDragging Then
			dragSize = SystemInformation.DragSize
			If dragSize.Width < Math.Abs(oMouseDownLocation.X - e.X) Or _
			dragSize.Height < Math.Abs(oMouseDownLocation.Y - e.Y) Then
				OnMouseDragBegin(oMouseDownLocation)
				bIsDragging = True
			End If
		End If
		If bIsDragging Then
			OnMouseDragMove(e.Location)
		End If
		' Hot state starts on the first mouse move, not in OnMouseEnter. The tooltip is requested
		' only after the state has changed to Hot.
		If Not bHot Then
			bHot = True
			OnStateChangedInternal(WidgetState.Hot)
			If Not oToolTip Is Nothing Then
				GetToolkitManager.PopupManager.UpdateTooltip(Me)
			End If
		End If
		RaiseEvent MouseMove(Me, e)
	End Sub

	''' <summary>
	''' Called when a mouse button is pressed. e is in the container's coordinates.
	''' </summary>
	''' <param name="e">The event data.</param>
	Protected Friend Overridable Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		oMouseDownLocation = e.Location
		RaiseEvent MouseDown(Me, e)
	End Sub

	''' <summary>
	''' Called when the mouse is released.
	''' </summary>
	''' <param name="e">The event data.</param>
	Protected Friend Overridable Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
		' Drag end runs before the flag is reset, so the override still sees bIsDragging as True.
		' MouseUp is raised whether or not a drag took place.
		If bIsDragging Then
			OnMouseDragEnd()
			bIsDragging = False
		End If
		RaiseEvent MouseUp(Me, e)
	End Sub

	''' <summary>
	''' Called when the button is double clicked
	''' </summary>
	Protected Friend Overridable Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
	End Sub

	''' <summary>
	''' Called when the drag operation starts.
	''' </summary>
	Protected Overridable Sub OnMouseDragBegin(ByVal oPt As Point)
	End Sub

	''' <summary>
	''' Called when the mouse moves.
	''' </summary>
	Protected Overridable Sub OnMouseDragMove(ByVal oPt As Point)
	End Sub

	''' <summary>
	''' Called when the drag operation ends.
	''' </summary>
	Protected Overridable Sub OnMouseDragEnd()
	End Sub

#End Region
#End Region

	''' <summary>
	''' Gets the WidgetBaseDesigner linked to this instance.
	''' </summary>
	Protected Friend Function GetDesigner() As WidgetBaseDesigner
		' GetService returns Nothing when the component has no site, so this returns Nothing
		' outside a designer.
		Dim oService As IDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
		If oService IsNot Nothing Then
			Return CType(oService.GetDesigner(Me), WidgetBaseDesigner)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Called when the widget needs to draw adornments for design purpose.
	''' </summary>
	''' <param name="g">A Graphics for painting ajustment onto the surface.</param>
	Protected Overridable Sub DrawDesignerAdornments(ByVal g As Graphics)
		' DesignMode is False for an unsited component, so adornments are drawn only under a
		' designer host.
		If Me.DesignMode Then
			Dim oDesigner As WidgetBaseDesigner = Me.GetDesigner
			If oDesigner IsNot Nothing Then oDesigner.PaintAdornments(g)
		End If
	End Sub

#Region "Rendering"

	''' <summary>
	''' Occurs when the control needs to draw its background .
	''' </summary>
	''' <remarks>
	''' Background can be used for drawing.
	''' Widgets overriding this method should call their parent class method passing the event argument.
	''' </remarks>
	Protected Overridable Sub OnDrawBackground(e As PaintWidgetArgs)
	End Sub

	''' <summary>
	''' Draws the foreground of the widget.
	''' </summary>
	''' <remarks>This method is not implemented by default.</remarks>
	Protected Overridable Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
	End Sub

	''' <summary>
	''' Draws the border of the control.
	''' </summary>
	Protected Overridable Sub DrawBorder(e As PaintWidgetArgs)
		If bShowBorder Then
			e.Renderer.DrawDefaultBorder(e.Graphics, Me)
		End If
	End Sub

	''' <summary>
	''' Paints the widget onto the surface.
	''' </summary>
	''' <param name="e">
	''' The parameter passed by the framework to the caller through the <see cref="PaintWidgetArgs"/> is the <see cref="Graphics"/> instance used to paint the widget on the surface 
	''' and shouldn't be disposed by the caller.
	''' </param>
	''' <remarks>This method should not be called directly by user's code. The parameter passed by the framework through the <see cref="PaintWidgetArgs"/> is the <see cref="Graphics"/> instance used to paint the widget on the surface.
	''' Widgets deriving from this class should override <see cref="OnDrawBackground"/> and/or <see cref="OnDrawForeground"/> in order to handle the drawing.</remarks>
	Protected Friend Overridable Sub OnPaint(ByVal e As PaintWidgetArgs)
		' The flag is cleared before InternalLayout runs. If the layout code calls Layout() again,
		' the flag is set once more and the work happens on the next paint instead of being lost.
		If Me.bLayoutNeeded Then
			Me.bLayoutNeeded = False
			Me.InternalLayout(e.Graphics)
		End If
		' Background is drawn first, then foreground, then adornments, so adornments end up on
		' top. In each step the overridable method runs before the event handlers.
		Me.OnDrawBackground(e)
		' Handlers receive oBounds, which is relative to the container and not to the surface.
		RaiseEvent DrawBackground(Me, New DrawEventArgs(e.Graphics, Me.oBounds))

		'Render the widget as it has been defined in the overriden methods.
		Me.OnDrawForeground(e)
		RaiseEvent DrawForeground(Me, New DrawEventArgs(e.Graphics, Me.oBounds))

		'Paint designer ajustments if applicable.
		Me.DrawDesignerAdornments(e.Graphics)
	End Sub
#End Region

#Region "Properties - Serialization"

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Protected Overridable Function ShouldSerializeBackColor() As Boolean
		' White must match the value set in the constructor. If one changes, the other must change
		' too, or the default colour will be written out or lost.
		Return Not Me.oBackColor = System.Drawing.Color.White
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Private Function ShouldSerializeFont() As Boolean
		' Only a font set on this widget is serialized. A font taken from the container or the
		' surface is not.
		Return Not Me.oFont Is Nothing
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Protected Function ShouldSerializeImage() As Boolean
		Return Not Me.oImage Is Nothing
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Private Function ShouldSerializeContextMenu() As Boolean
		Return Not Me.oContextMenu Is Nothing
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Protected Function ShouldSerializeText() As Boolean
		Return Not String.IsNullOrEmpty(Me.sText)
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Private Function ShouldSerializeTag() As Boolean
		Return Not Me.oTag Is Nothing
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Friend Function ShouldSerializePadding() As Boolean
		' The comparison is against the overridable DefaultPadding, so a derived widget's own
		' default is not serialized.
		Return Not Me.Padding.Equals(Me.DefaultPadding)
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	''' <returns>Private variable is compared with the default value.</returns>
	Friend Function ShouldSerializeMargin() As Boolean
		Return Not Me.Margin.Equals(Me.DefaultMargin)
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	Friend Function ShouldSerializeBoundsLayout() As Boolean
		' The surface's main container never serializes its layout bounds or its surface bounds.
		If Not oSurface Is Nothing AndAlso Not oSurface.MainContainer Is Nothing AndAlso oSurface.MainContainer Is Me Then Return False

		' Other widgets serialize their bounds only when no container decides their placement.
		' Bounds that an imposing container computes would be overwritten anyway.
		Return oContainer Is Nothing OrElse Not oContainer.ChildrenLayoutImposed
	End Function

	''' <summary>
	''' Tests for serialisation.
	''' </summary>
	Friend Function ShouldSerializeSurfaceBounds() As Boolean
		If Not oSurface Is Nothing AndAlso Not oSurface.MainContainer Is Nothing AndAlso oSurface.MainContainer Is Me Then Return False

		Return True
	End Function
#End Region

#Region "Cloning"

	Public Function Clone() As Object Implements ICloneable.Clone
		' MemberwiseClone copies every field, including the event delegate fields. The clone
		' therefore shares its handlers, container, surface, tooltip, context menu and bindings
		' with the original.
		Dim oClone As WidgetBase = CType(Me.MemberwiseClone(), WidgetBase)
		If Image IsNot Nothing Then
			' Only the bitmap is copied in depth. Assigning it goes through the Image setter, so
			' the clone also runs PreferedSizeChanging.
			oClone.Image = CType(Image.Clone(), Bitmap)
		End If
		Return oClone
	End Function

#End Region

End Class

End Namespace
