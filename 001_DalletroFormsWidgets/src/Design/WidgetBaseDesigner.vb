' Provides the design-time behaviour for every widget on a host surface: it tracks selection,
' draws adornments, offers sizing handles and starts drag-and-drop moves. Initialize must run
' first, because it stores the widget and fetches the selection, host and component-change
' services that almost every other member uses. Dispose unhooks the two service events again.
' Mouse input flows from OnMouseDown and OnMouseMove into InitiateDrag, which packs the selection
' into a WidgetDataObject. The drop-target methods then highlight the widget under the cursor and
' pick the drag effect. GetGlyphs and PaintAdornments turn CanSize, the selection rules and Dock
' into the handles and borders the user sees.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Abstractions
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Design
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Namespace Design
	Public Class WidgetBaseDesigner
		Inherits ComponentDesigner
		Implements IDropTarget

		''' <summary>
		''' Cached selection state that OnSelectionChanged compares against the service, so the
		''' widget repaints only when its own selection actually flips.
		''' </summary>
		Protected bSelected As Boolean

		''' <summary>
		''' Set once in Initialize; nearly every member dereferences it without a check, so they all
		''' assume Initialize has already run.
		''' </summary>
		Protected oWidget As WidgetBase

		''' <summary>
		''' Fetched once in Initialize through GetService from the component's site; the three
		''' service fields below are obtained the same way.
		''' </summary>
		Protected oSelectionService As ISelectionService
		Protected oDesignerHost As IDesignerHost
		Protected oComponentChangeService As IComponentChangeService
		Protected oContextMenu As ContextMenuStrip
		''' <summary>
		''' Press point recorded by OnMouseDown; OnMouseMove measures drag distance from it, and
		''' InitiateDrag receives it rather than the current point.
		''' </summary>
		Protected oLastMousePoint As Point = Point.Empty
		Protected oVerbsCollection As DesignerVerbCollection
		''' <summary>
		''' Bit flags read by GetGlyphs; with the default AllSizeable an undocked widget gets all
		''' eight grab handles, and subclasses narrow it to drop edges.
		''' </summary>
		Protected oSelectionRules As SelectionRules = SelectionRules.AllSizeable
		Protected oAddMenuItem As ToolStripMenuItem
		Protected bShowActionMenu As Boolean = True
		''' <summary>
		''' Raised by OnDragEnter and cleared by OnDragLeave; while true, PaintAdornments tints the
		''' widget and calls DrawDragInsertion.
		''' </summary>
		Protected bDraggingOver As Boolean = False
		''' <summary>
		''' One resize behavior, built in Initialize from the site, is shared by every grab handle
		''' glyph that GetGlyphs creates.
		''' </summary>
		Private _RulerGlyph As WidgetResizeBehavior

		''' <summary>
		''' Moves by a delta, wrapped in changing and changed notifications so the designer records
		''' Location; for example (20,30) offset by (5,-10) becomes (25,20).
		''' </summary>
		Public Sub OffsetLocation(ByVal iX As Integer, ByVal iY As Integer)
			RaiseComponentChanging(TypeDescriptor.GetProperties(oWidget)("Location"))
			oWidget.Location = New Point(oWidget.Location.X + iX, oWidget.Location.Y + iY)
			RaiseComponentChanged(TypeDescriptor.GetProperties(oWidget)("Location"), Nothing, Nothing)
		End Sub

		''' <summary>
		''' Called from Initialize only when no menu exists yet, so an override can build its own
		''' menu; the renderer uses system colours instead of the professional palette.
		''' </summary>
		Protected Overridable Sub CreateContextMenu()
			oContextMenu = New ContextMenuStrip()
			Dim colorTable As New ProfessionalColorTable()
			colorTable.UseSystemColors = True
			oContextMenu.Renderer = New ToolStripProfessionalRenderer(colorTable)
		End Sub

		''' <summary>
		''' Checks run in order: Fill dock, a parent that imposes child layout, no parent at all,
		''' then an auto-sized Label. A widget docked to one side still counts as sizable; GetGlyphs
		''' limits which edges it gets.
		''' </summary>
		Protected Overridable Function CanSize() As Boolean
			If oWidget.Dock = DockStyle.Fill Then Return False
			If oWidget.ParentContainer IsNot Nothing AndAlso oWidget.ParentContainer.ChildrenLayoutImposed Then
				Return False
			End If
			If oWidget.ParentContainer Is Nothing Then Return False
			Dim oLabel = TryCast(oWidget, Dalletro.Forms.Widgets.Widgets.Label)
			If oLabel IsNot Nothing AndAlso oLabel.AutoSize Then
				Return False
			End If
			Return True
		End Function

		''' <summary>
		''' Requires Dock None and a parent container, so a widget without a parent, such as a main
		''' container, is never movable.
		''' </summary>
		Protected Overridable Function CanMove() As Boolean
			If oWidget.Dock <> DockStyle.None Then Return False
			If oWidget.ParentContainer Is Nothing Then Return False
			Return True
		End Function

		''' <summary>
		''' Makes this widget the sole click selection; it does nothing when the selection service
		''' was not found.
		''' </summary>
		Friend Sub SelectWidget()
			If oSelectionService IsNot Nothing Then
				oSelectionService.SetSelectedComponents(New Object() {oWidget}, SelectionTypes.Click)
			End If
		End Sub

		''' <summary>
		''' Empty in the base class; GetGlyphs adds a smart tag only when a subclass returns at
		''' least one type.
		''' </summary>
		Public Overridable ReadOnly Property ProposedChildTypes() As Type()
			Get
				Return New Type() {}
			End Get
		End Property

		''' <summary>
		''' Fires for every selection change on the surface; comparing with the cached flag avoids
		''' invalidating widgets whose own state did not change.
		''' </summary>
		Protected Overridable Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
			If oSelectionService.GetComponentSelected(oWidget) <> bSelected Then
				bSelected = Not bSelected
				oWidget.Invalidate()
			End If
		End Sub

		Protected Sub SelectHostingSurface(ByVal sender As Object, ByVal e As EventArgs)
		End Sub

		''' <summary>
		''' Opens the context menu at the cursor, converted to host surface client coordinates;
		''' without a host surface it does nothing.
		''' </summary>
		Public Sub ShowAddWidgetMenu()
			If oWidget IsNot Nothing AndAlso oWidget.HostSurface IsNot Nothing Then
				Dim oPos As Point = oWidget.HostSurface.PointToClient(Cursor.Position)
				oContextMenu.Show(oWidget.HostSurface, oPos)
			End If
		End Sub

		Protected Sub ShowMenuContext()
			If oWidget IsNot Nothing AndAlso oWidget.HostSurface IsNot Nothing Then
				Dim oPos As Point = oWidget.HostSurface.PointToClient(Cursor.Position)
				oContextMenu.Show(oWidget.HostSurface, oPos)
			End If
		End Sub

		''' <summary>
		''' Detaches exactly the two handlers attached in Initialize; an override that attaches more
		''' should also call this base method.
		''' </summary>
		Protected Overridable Sub DoCleansing()
			RemoveHandler oSelectionService.SelectionChanged, AddressOf OnSelectionChanged
			RemoveHandler oComponentChangeService.ComponentRemoving, AddressOf OnComponentRemoving
		End Sub

		''' <summary>
		''' Handlers are removed before the context menu is disposed, and the base designer is
		''' disposed last.
		''' </summary>
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				DoCleansing()
				oContextMenu.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		''' <summary>
		''' The service raises this for every component being removed, so it first filters for its
		''' own widget.
		''' </summary>
		Protected Overridable Sub OnComponentRemoving(ByVal sender As Object, ByVal e As ComponentEventArgs)
			If e.Component Is oWidget Then
				If oWidget.ParentContainer IsNot Nothing Then
					If oWidget.ParentContainer.Children.Contains(oWidget) Then
						' Wrapping the Children removal in change notifications on the parent
						' makes the designer record the parent's new child list.
						oComponentChangeService.OnComponentChanging(oWidget.ParentContainer, TypeDescriptor.GetProperties(oWidget.ParentContainer)("Children"))
						oWidget.ParentContainer.Children.Remove(oWidget)
						oComponentChangeService.OnComponentChanged(oWidget.ParentContainer, TypeDescriptor.GetProperties(oWidget.ParentContainer)("Children"), Nothing, Nothing)
						oWidget.ParentContainer.Invalidate()
						' After the widget leaves its parent, the parent becomes the selection so
						' focus does not stay on a removed component.
						oSelectionService.SetSelectedComponents(New Object() {oWidget.ParentContainer})
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Only widgets with a parent get defaults. Location is (10,10) offset by the parent
		''' surface bounds origin, so bounds at (4,24) give (14,34). The parent's designer must be a
		''' ContainerWidgetDesigner for the casts to succeed.
		''' </summary>
		Public Overrides Sub InitializeNewComponent(ByVal defaultValues As IDictionary)
			MyBase.InitializeNewComponent(defaultValues)
			If oWidget.ParentContainer IsNot Nothing Then
				Dim oStartLocation As New Point(10, 10)
				oStartLocation.Offset(CType(oWidget.ParentContainer.GetDesigner(), ContainerWidgetDesigner).GetSurfaceBounds().Location)
				oWidget.Location = oStartLocation
				oComponentChangeService.OnComponentChanging(oWidget, TypeDescriptor.GetProperties(oWidget)("Size"))
				oWidget.Size = oWidget.DefaultSize
				oComponentChangeService.OnComponentChanged(oWidget, TypeDescriptor.GetProperties(oWidget)("Size"), Nothing, Nothing)
				' The tab index comes from the parent designer, and the text defaults to the site
				' name the host assigned.
				oWidget.TabIndex = CType(oWidget.ParentContainer.GetDesigner(), ContainerWidgetDesigner).GetNextTabIndex()
				If oWidget.Site IsNot Nothing Then
					oWidget.Text = oWidget.Site.Name
				End If
			End If
		End Sub

		''' <summary>
		''' Builds the verbs only once; the Verbs property returns this field, so it stays Nothing
		''' until Initialize calls this method.
		''' </summary>
		Protected Overridable Sub CreateDesignerVerbCollection()
			If (oVerbsCollection Is Nothing) Then
				oVerbsCollection = New DesignerVerbCollection()
				'Select the parent container
				oVerbsCollection.Add(New DesignerVerb("Select the parent container of this widget", AddressOf vwMakeParentWidgetActive))
				'Select the hosting surface
				oVerbsCollection.Add(New DesignerVerb("Select the parent hosting surface", AddressOf vwMakeHostingSurfaceActive))
			End If
		End Sub

		''' <summary>
		''' Order matters: the widget is stored first because CreateContextMenu overrides and the
		''' handlers may use it, and the resize behavior needs the site from the base Initialize.
		''' </summary>
		Public Overrides Sub Initialize(ByVal component As IComponent)
			MyBase.Initialize(component)
			oWidget = CType(component, WidgetBase)
			If oContextMenu Is Nothing Then
				CreateContextMenu()
			End If
			oDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
			oSelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
			oComponentChangeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
			AddHandler oSelectionService.SelectionChanged, AddressOf OnSelectionChanged
			AddHandler oComponentChangeService.ComponentRemoving, AddressOf OnComponentRemoving
			CreateDesignerVerbCollection()
			_RulerGlyph = New WidgetResizeBehavior(Me.Component.Site)
		End Sub

		Public ReadOnly Property AssociatedWidget() As WidgetBase
			Get
				Return oWidget
			End Get
		End Property

		''' <summary>
		''' Verb handler: selects the parent container only when that parent has a designer.
		''' </summary>
		Private Sub vwMakeParentWidgetActive(ByVal sender As Object, ByVal e As EventArgs)
			If oWidget.ParentContainer IsNot Nothing Then
				Dim oParentDesigner As WidgetBaseDesigner = oWidget.ParentContainer.GetDesigner
				If oParentDesigner IsNot Nothing Then
					oSelectionService.SetSelectedComponents(New Object() {oWidget.ParentContainer})
				End If
			End If
		End Sub

		''' <summary>
		''' Verb handler: selects the host surface itself, when the widget has one.
		''' </summary>
		Private Sub vwMakeHostingSurfaceActive(ByVal sender As Object, ByVal e As EventArgs)
			If oWidget.HostSurface IsNot Nothing Then
				oSelectionService.SetSelectedComponents(New Object() {oWidget.HostSurface})
			End If
		End Sub

		'Helper functions
		Protected Function IsInTabOrderMode() As Boolean
			' Tab-order mode belongs to the host surface designer; with no host, no surface or no
			' such designer the answer is False.
			If oDesignerHost IsNot Nothing AndAlso oWidget.HostSurface IsNot Nothing Then
				Dim oHostSurfaceDesigner As HostSurfaceBaseDesigner = CType(oDesignerHost.GetDesigner(oWidget.HostSurface), HostSurfaceBaseDesigner)
				If oHostSurfaceDesigner IsNot Nothing Then Return oHostSurfaceDesigner.InTabOrderMode
			End If
			Return False
		End Function

		''' <summary>
		''' The main container gets no badge. Other widgets get a rounded badge at their top-left
		''' corner, sized to the TabIndex text, filled with the highlight colour and drawn with a
		''' white outline and white text.
		''' </summary>
		Protected Sub DrawTabOrder(ByVal g As Graphics)
			If CType(oWidget.HostSurface, HostSurfaceBase).MainContainer IsNot oWidget Then
				Using oFont As New Font("Arial", 8, FontStyle.Bold)
					Dim oTextSize As Size = TextRenderer.MeasureText(CStr(oWidget.TabIndex), oFont)
					Dim oRect As New Rectangle(oWidget.Bounds.Left + 1, oWidget.Bounds.Top + 1, oTextSize.Width, oTextSize.Height)
					Using oPath As Drawing2D.GraphicsPath = DrawingHelpers.GetRoundedRectPath(oRect, 3)
						g.FillPath(SystemBrushes.Highlight, oPath)
						g.DrawPath(Pens.White, oPath)
					End Using
					TextRenderer.DrawText(g, CStr(oWidget.TabIndex), oFont, oRect.Location, Color.White)
				End Using
			End If
		End Sub

		''' <summary>
		''' A smart tag is added first when child types exist. Corner handles need Dock None plus
		''' both adjacent edges allowed. A middle handle appears on the edge opposite the docked
		''' side, so Dock Top with AllSizeable yields only MiddleBottom.
		''' </summary>
		Public Overridable Function GetGlyphs(oBehavior As BehaviorService, bPrimary As Boolean) As List(Of Glyph)
			Dim colGlyphs As New List(Of Glyph)
			If ProposedChildTypes.Length > 0 Then
				colGlyphs.Add(New SmartTagGlyph(oBehavior, oWidget, Me))
			End If
			If CanSize() Then
				If oWidget.Dock = DockStyle.None Then
					'Sizing glyphs for corners
					If (oSelectionRules And SelectionRules.TopSizeable) = SelectionRules.TopSizeable And (oSelectionRules And SelectionRules.LeftSizeable) = SelectionRules.LeftSizeable Then
						colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.UpperLeft, _RulerGlyph, bPrimary))
					End If
					If (oSelectionRules And SelectionRules.TopSizeable) = SelectionRules.TopSizeable And (oSelectionRules And SelectionRules.RightSizeable) = SelectionRules.RightSizeable Then
						colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.UpperRight, _RulerGlyph, bPrimary))
					End If
					If (oSelectionRules And SelectionRules.LeftSizeable) = SelectionRules.LeftSizeable And (oSelectionRules And SelectionRules.BottomSizeable) = SelectionRules.BottomSizeable Then
						colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.LowerLeft, _RulerGlyph, bPrimary))
					End If
					If (oSelectionRules And SelectionRules.BottomSizeable) = SelectionRules.BottomSizeable And (oSelectionRules And SelectionRules.RightSizeable) = SelectionRules.RightSizeable Then
						colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.LowerRight, _RulerGlyph, bPrimary))
					End If
				End If
				'Sizing glyphs for middle
				If (oSelectionRules And SelectionRules.TopSizeable) = SelectionRules.TopSizeable AndAlso (oWidget.Dock = DockStyle.Bottom Or oWidget.Dock = DockStyle.None) Then
					colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.MiddleTop, _RulerGlyph, bPrimary))
				End If
				If (oSelectionRules And SelectionRules.BottomSizeable) = SelectionRules.BottomSizeable AndAlso (oWidget.Dock = DockStyle.Top Or oWidget.Dock = DockStyle.None) Then
					colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.MiddleBottom, _RulerGlyph, bPrimary))
				End If
				If (oSelectionRules And SelectionRules.LeftSizeable) = SelectionRules.LeftSizeable AndAlso (oWidget.Dock = DockStyle.Right Or oWidget.Dock = DockStyle.None) Then
					colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.MiddleLeft, _RulerGlyph, bPrimary))
				End If
				If (oSelectionRules And SelectionRules.RightSizeable) = SelectionRules.RightSizeable AndAlso (oWidget.Dock = DockStyle.Left Or oWidget.Dock = DockStyle.None) Then
					colGlyphs.Add(New GrabHandleGlyph(oBehavior, Me, GrabHandleType.MiddleRight, _RulerGlyph, bPrimary))
				End If
			End If
			Return colGlyphs
		End Function

		''' <summary>
		''' Hook drawn after the drag highlight in PaintAdornments; it is empty in the base class.
		''' </summary>
		Protected Overridable Sub DrawDragInsertion(ByVal g As Graphics)
			'Draw extra adornment if it is dragging over a container with a layout imposed.
		End Sub

		''' <summary>
		''' Anti-aliasing is on only for the rounded tab-order badge and is turned off before the
		''' straight border lines are drawn.
		''' </summary>
		Public Overridable Sub PaintAdornments(ByVal g As Graphics)
			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			If IsInTabOrderMode() Then
				DrawTabOrder(g)
			End If
			g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
			Dim oBounds As Rectangle = oWidget.Bounds
			If oSelectionService.GetComponentSelected(oWidget) Then
				ControlPaint.DrawBorder(g, oBounds, Color.Black, ButtonBorderStyle.Dotted)
			End If
			If bDraggingOver Then
				' The drag tint is inset by one pixel on each side, and its 40 alpha keeps the
				' widget's contents visible.
				Dim oRect As New Rectangle(oWidget.Bounds.Left + 1, oWidget.Bounds.Top + 1, oWidget.Bounds.Width - 2, oWidget.Bounds.Height - 2)
				Using oBrush As SolidBrush = New SolidBrush(Color.FromArgb(40, SystemColors.Highlight))
					g.FillRectangle(oBrush, oRect)
				End Using
				g.DrawRectangle(SystemPens.Highlight, oRect)
				DrawDragInsertion(g)
			End If
		End Sub

		''' <summary>
		''' Looks up the designer through the widget and shows the SizeAll cursor only when CanMove
		''' allows moving.
		''' </summary>
		Protected Friend Overridable Sub OnSetCursor(ByVal oPos As Point)
			Dim oDesigner As WidgetBaseDesigner = oWidget.GetDesigner()
			If oDesigner Is Nothing Then
				Cursor.Current = Cursors.Default
			Else
				If Not oDesigner.CanMove() Then
					Cursor.Current = Cursors.Default
				Else
					Cursor.Current = Cursors.SizeAll
				End If
			End If
		End Sub

		''' <summary>
		''' Hook called immediately before DoDragDrop starts; it is empty in the base class.
		''' </summary>
		Protected Overridable Sub DoPreDrag()
		End Sub

		''' <summary>
		''' The whole drag is abandoned if any selected component is not a widget with a designer;
		''' the first selected element becomes the primary selection.
		''' </summary>
		Protected Overridable Sub InitiateDrag(ByVal oPt As Point)
			If oSelectionService.GetSelectedComponents.Count > 0 Then
				For Each oComponent As Component In oSelectionService.GetSelectedComponents
					If Not TypeOf (oComponent) Is WidgetBase Then Exit Sub
					If CType(oComponent, WidgetBase).GetDesigner Is Nothing Then Exit Sub
				Next
				Dim colSelectedComponents(oSelectionService.SelectionCount - 1) As WidgetBase
				oSelectionService.GetSelectedComponents.CopyTo(colSelectedComponents, 0)
				Dim oPrimarySelection As WidgetBase = colSelectedComponents(0)
				Dim colWidgetsControls As New List(Of WidgetBase)
				colWidgetsControls.AddRange(colSelectedComponents)
				' When more than one widget is selected, a message is shown through IUIService if
				' the host provides that service.
				If colWidgetsControls.Count > 1 Then
					Dim uiServ As IUIService = CType(GetService(GetType(IUIService)), IUIService)
					If (Not uiServ Is Nothing) Then
						uiServ.ShowMessage("Only one widget can be moved or copied at once.")
					End If
				End If
				Dim oDesigner As WidgetBaseDesigner = oPrimarySelection.GetDesigner
				If oDesigner Is Nothing OrElse Not oDesigner.CanMove() Then Exit Sub
				' Widgets inside an ApplicationMenu are never dragged, matching IsDeletable.
				If Not (oPrimarySelection.ParentContainer Is Nothing) AndAlso TypeOf (oPrimarySelection.ParentContainer) Is ApplicationMenu Then Exit Sub
				If Not oPrimarySelection.HostSurface Is Nothing Then
					' The main container is taken out of the drag list, and a drag starts only if
					' widgets remain.
					If colWidgetsControls.Contains(CType(oPrimarySelection.HostSurface, HostSurfaceBase).MainContainer) Then
						colWidgetsControls.Remove(CType(oPrimarySelection.HostSurface, HostSurfaceBase).MainContainer)
					End If
					If colWidgetsControls.Count > 0 Then
						Dim oDataObject As New WidgetDataObject(colWidgetsControls, Nothing, CType(oPrimarySelection.HostSurface, HostSurfaceBase), VectorFromMousePoint(colWidgetsControls(0), oPt), oPt)
						DoPreDrag()
						' DoDragDrop on the host surface allows either copy or move; OnDragOver
						' picks between them from the Ctrl key.
						oPrimarySelection.HostSurface.DoDragDrop(oDataObject, DragDropEffects.Copy Or DragDropEffects.Move)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Offset of the press point from the widget's top-left corner in surface coordinates; a
		''' widget at (50,40) pressed at (62,45) gives (12,5).
		''' </summary>
		Private Function VectorFromMousePoint(ByVal oPrimary As WidgetBase, ByVal oMousePos As Point) As Point
			Return New Point(oMousePos.X - oPrimary.BoundsInSurface.X, oMousePos.Y - oPrimary.BoundsInSurface.Y)
		End Function

		''' <summary>
		''' Base widgets accept no children; container designers override this and the next two
		''' members.
		''' </summary>
		Public Overridable Function CanParentWidget(ByVal oComponent As Component) As Boolean
			Return False
		End Function

		Protected Friend Overridable Function CanBeParentedTo(ByVal oComponent As Component) As Boolean
			Return True
		End Function

		Protected Overridable Function CanParent(ByVal oData As IDataObject) As Boolean
			Return False
		End Function

		''' <summary>
		''' No drop handling in the base class; entering and leaving only toggle the highlight.
		''' </summary>
		Public Overridable Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs) Implements IDropTarget.OnDragDrop
		End Sub

		Public Overridable Sub OnDragEnter(ByVal e As DragEventArgs) Implements IDropTarget.OnDragEnter
			bDraggingOver = True
			oWidget.Invalidate()
		End Sub

		Public Overridable Sub OnDragLeave(ByVal e As EventArgs) Implements IDropTarget.OnDragLeave
			bDraggingOver = False
			oWidget.Invalidate()
		End Sub

		''' <summary>
		''' Only WidgetDataObject payloads are accepted: Ctrl held gives Copy, otherwise Move, and
		''' any other data gives None.
		''' </summary>
		Public Overridable Sub OnDragOver(ByVal e As DragEventArgs) Implements IDropTarget.OnDragOver
			Dim oDataObject As WidgetDataObject = TryCast(e.Data, WidgetDataObject)
			If oDataObject IsNot Nothing Then
				If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
					e.Effect = DragDropEffects.Copy
				Else
					e.Effect = DragDropEffects.Move
				End If
			Else
				e.Effect = DragDropEffects.None
			End If
		End Sub

		''' <summary>
		''' Forwards to the component change service so callers outside this class can mark property
		''' edits for the designer.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanging(ByVal oObj As Object, ByVal oMember As MemberDescriptor)
			oComponentChangeService.OnComponentChanging(oObj, oMember)
		End Sub

		Protected Friend Sub NotifyPropertyChanged(ByVal oObj As Object, ByVal oMember As MemberDescriptor, ByVal oOldValue As Object, ByVal oNewValue As Object)
			oComponentChangeService.OnComponentChanged(oObj, oMember, oOldValue, oNewValue)
		End Sub

		''' <summary>
		''' Records the press point that a later move measures the drag from; in tab-order mode the
		''' click numbers the widget.
		''' </summary>
		Protected Friend Overridable Sub OnMouseDown(ByVal oPt As Point)
			oLastMousePoint = oPt
			ManageTabOrder()
		End Sub

		Protected Friend Overridable Sub OnMouseUp()
		End Sub

		''' <summary>
		''' A drag starts once the left button is held and the pointer leaves the system drag
		''' rectangle on either axis. With a 4x4 drag size and a press at (10,10), moving to (15,11)
		''' triggers it because 5 exceeds 4.
		''' </summary>
		Protected Friend Overridable Sub OnMouseMove(ByVal oPt As Point)
			OnSetCursor(oPt)
			If Control.MouseButtons = MouseButtons.Left Then
				Dim oDragSize As System.Drawing.Size = SystemInformation.DragSize
				If oDragSize.Width < Math.Abs(oLastMousePoint.X - oPt.X) Or oDragSize.Height < Math.Abs(oLastMousePoint.Y - oPt.Y) Then
					InitiateDrag(oLastMousePoint)
				End If
			End If
		End Sub

		''' <summary>
		''' In tab-order mode, each click on a tab-stop widget assigns the command handler's current
		''' step as its TabIndex and then increments the step, numbering widgets in click order.
		''' </summary>
		Protected Sub ManageTabOrder()
			If IsInTabOrderMode() Then
				If oWidget.TabStop Then
					If oDesignerHost IsNot Nothing Then
						Dim oCommandHandler As WidgetMenuCommandHandler = CType(GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
						If oCommandHandler IsNot Nothing Then
							oWidget.TabIndex = oCommandHandler.GetStepSize()
							oCommandHandler.SetStepSize(oCommandHandler.GetStepSize() + 1)
							oWidget.Invalidate()
						End If
					End If
				Else
					MessageBox.Show("The widget:" & oWidget.ToString())
				End If
			End If
		End Sub

		''' <summary>
		''' Widgets inside an ApplicationMenu report that they cannot be deleted; everything else
		''' can.
		''' </summary>
		Protected Friend Overridable Function IsDeletable() As Boolean
			If oWidget.ParentContainer IsNot Nothing AndAlso TypeOf oWidget.ParentContainer Is ApplicationMenu Then
				Return False
			End If
			Return True
		End Function

		''' <summary>
		''' Returns the collection built by CreateDesignerVerbCollection during Initialize.
		''' </summary>
		Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
			Get
				Return oVerbsCollection
			End Get
		End Property
	End Class

	''' <summary>
	''' Drag payload created by InitiateDrag, holding the dragged widgets, the source surface, the
	''' grip offset and the press point. The list reference is stored as given, not copied.
	''' </summary>
	Public Class WidgetDataObject : Inherits DataObject
		Public Sub New(ByVal _Widgets As List(Of WidgetBase), ByVal _PrimarySelection As WidgetBase, ByVal _Surface As HostSurfaceBase, ByVal _Vector As Point, ByVal _MousePos As Point)
			m_Widgets = _Widgets
			m_PrimarySelection = _PrimarySelection
			m_Surface = _Surface
			m_Vector = _Vector
			m_MousePos = _MousePos
		End Sub

		Private m_Widgets As List(Of WidgetBase)
		Private m_PrimarySelection As WidgetBase
		Private m_Surface As HostSurfaceBase
		Private m_Vector As Point
		Private m_MousePos As Point

		Public ReadOnly Property InitialMousePos As Point
			Get
				Return m_MousePos
			End Get
		End Property

		Public ReadOnly Property Vector As Point
			Get
				Return m_Vector
			End Get
		End Property

		Public ReadOnly Property WidgetList As List(Of WidgetBase)
			Get
				Return m_Widgets
			End Get
		End Property

		Public ReadOnly Property PrimarySelection As WidgetBase
			Get
				Return m_PrimarySelection
			End Get
		End Property

		Public ReadOnly Property HostingSurface As HostSurfaceBase
			Get
				Return m_Surface
			End Get
		End Property
	End Class
End Namespace
