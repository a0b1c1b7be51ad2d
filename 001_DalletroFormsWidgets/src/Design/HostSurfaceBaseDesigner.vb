Imports System.ComponentModel
Imports System.Windows.Forms.Design.Behavior
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports System.Windows.Forms.Design

Namespace Design
''' <summary>
''' Designer for the host surface. It creates the root container, routes raw mouse messages and drag
''' events to widget designers, keeps selection glyphs on its own adorner and provides the smart-tag
''' list.
''' </summary>
Public Class HostSurfaceBaseDesigner
    Inherits System.Windows.Forms.Design.ParentControlDesigner

#Region "Attributes"
    Protected oDesignerHost As IDesignerHost
    Protected oHostSurface As HostSurfaceBase
    Protected oSelectionService As ISelectionService
    Protected oDragingOverWidget As WidgetBase = Nothing
    Protected oMouseDownedItem As WidgetBase = Nothing
    Protected oAdorner As Adorner
    Protected oGlyphs As New List(Of Glyph)
    Private oMenuCommandHandler As WidgetMenuCommandHandler
    Protected oDragingWidgets As WidgetBase() = Nothing
    Protected oVerbsCollection As DesignerVerbCollection
    Protected bIsInTabOrderMode As Boolean = False
    Protected bIsDragging As Boolean = False
    ''' <summary>
    ''' Where the last drag outline was drawn, kept so the same reversible frame can be drawn again
    ''' to erase it.
    ''' </summary>
    Protected oLastDragOverPoint As Point
    ''' <summary>
    ''' Pointer offset from the dragged widget's origin, subtracted when drawing outlines.
    ''' </summary>
    Protected oDraggingSelectionVector As Point
    Protected oActionLists As DesignerActionListCollection
    Protected bIsPopup As Boolean = False
#End Region

#Region "Properties"
    ''' <summary>
    ''' This will signal that the tab order mode has been activated.
    ''' A glyph object will be used to draw the required information.
    ''' </summary>
    Public Property InTabOrderMode() As Boolean
        Get
            Return bIsInTabOrderMode
        End Get
        Set(ByVal value As Boolean)
            bIsInTabOrderMode = value
        End Set
    End Property

    Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
        Get
            ' Created once and cached, so the smart-tag panel always gets the same list.
            If (oActionLists Is Nothing) Then
                oActionLists = New DesignerActionListCollection
                oActionLists.Add(New HostSurfaceActionList(Me))
            End If
            Return oActionLists
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The default root is a plain panel. Derived designers override this to create their own root.
    ''' </summary>
    Protected Overridable Sub CreateRootConteneur()
        Dim oTransaction As DesignerTransaction
        oTransaction = oDesignerHost.CreateTransaction(StringDecryptor.GetString(262911782))
        Try
            Dim oNewPanel As Widgets.Panel = CType(oDesignerHost.CreateComponent(GetType(Widgets.Panel)), Widgets.Panel)
            ' The host property change is announced around the assignment so undo and change
            ' tracking record the new root.
            RaiseComponentChanging(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)))
            oNewPanel.HostSurface = oHostSurface
            oNewPanel.Location = New Drawing.Point(0, 0)
            oNewPanel.Size = oHostSurface.ClientRectangle.Size
            oHostSurface.MainContainer = oNewPanel
            RaiseComponentChanged(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)), Nothing, Nothing)
            ' Unlike the ribbon and status bar versions, the panel's own designer is not
            ' initialized here.
            oTransaction.Commit()
        Catch ex As Exception
            Dim oUISVC As IUIService = CType(GetService(GetType(IUIService)), IUIService)
            oUISVC.ShowMessage(ex.ToString)
            oTransaction.Cancel()
        End Try
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Will create the root control and add it to the canvas.
    ''' </summary>
    ''' <param name="defaultValues">A set of default values. Not used.</param>
    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As System.Collections.IDictionary)
        ' Base setup comes first, then the root container is created. This runs for newly created
        ' host surfaces, not for loaded designs.
        MyBase.InitializeNewComponent(defaultValues)
        CreateRootConteneur()
    End Sub

    ''' <summary>
    ''' The most important method, it will return a reference to the control residing at
    ''' the designated place. If it is a child of a group, the group parent will be returned.
    ''' </summary>
    Protected Function GetItemAtPoint(ByVal oPt As System.Drawing.Point) As WidgetBase
        ' The following line gives the topmost control in the z-order.
        Return oHostSurface.MainContainer.GetWidgetAtInclude(oPt.X, oPt.Y)
    End Function

    ''' <summary>
    ''' Signals if the widget specified is indirectly parented by this one.This will happen
    ''' if a parent of it is grouped inside it.
    ''' </summary>
    ''' <param name="oParent">The parent widget</param>
    ''' <param name="oWidget">The widget to be tested it parents or grand parents
    ''' is parented by oParent.</param>
    ''' <returns>True if it is a grand parented and false otherwise.</returns>
    Protected Function IsParentedIndirectly(ByVal oParent As WidgetBase, ByVal oWidget As WidgetBase) As Boolean
        ' Walks up the parent chain and returns True only for a strict ancestor, never when
        ' oWidget is oParent itself.
        While (oWidget.ParentContainer IsNot Nothing)
            If (oWidget.ParentContainer Is oParent) Then Return True
            oWidget = oWidget.ParentContainer
        End While
        Return False
    End Function

    ''' <summary>
    ''' This will signal weither the Parent widget is the parent of a given widget.
    ''' </summary>
    ''' <param name="oParent">The supposed parent widget.</param>
    ''' <param name="oChild">The given child widget.</param>
    ''' <returns>True if it is the parent, false otherwise.</returns>
    Protected Function IsParentOf(ByVal oParent As WidgetBase, ByVal oChild As WidgetBase) As Boolean
        ' Only containers are checked, so a plain widget returns False even inside oParent. A
        ' container counts as its own parent here.
        If Not (TypeOf oChild Is ContainerBase) Then Return False
        If oChild Is oParent Then Return True
        If (oChild.ParentContainer Is Nothing) Then Return False
        Return IsParentOf(oParent, oChild.ParentContainer)
    End Function

    ''' <summary>
    ''' This will determin if a widget is CAPABLE to have children of its own. It does
    ''' not test if it can accept a certain widget as a child.
    ''' </summary>
    ''' <param name="oWidget">The widget to be tested.</param>
    ''' <returns>True if it can have children, false otherwise.</returns>
    Private Function IsAbleToParentWidgets(ByVal oWidget As WidgetBase) As Boolean
        ' A widget counts as able to hold children exactly when it has a designer. Whether it
        ' takes a given child is left to CanParentWidget.
        If ((oWidget Is Nothing) OrElse (oWidget.GetDesigner Is Nothing)) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' At a given position, this will return the first ContainerBase object that
    ''' can actually hold a widget together with its ParentContainer. Null if none.
    ''' </summary>
    ''' <param name="oParentWidget">The supposeed parent candidate. Nothing will use
    ''' the widget found at the given position.</param>
    Private Function FindTheRightContainer(ByVal oParentWidget As ContainerBase, _
               ByVal oPt As Point, ByVal oWidget As WidgetBase) As ContainerBase
        ' With no candidate given, the widget hit at the point is used. A hit that is not a
        ' container falls back to its parent container.
        If (oParentWidget Is Nothing) Then
            Dim oWidgetAtPoint As WidgetBase = oHostSurface.MainContainer.GetWidgetAtInclude(oPt.X, oPt.Y)

            If (oWidgetAtPoint Is Nothing) Then
                Return Nothing
            Else
                oParentWidget = TryCast(oWidgetAtPoint, ContainerBase)
                If (oParentWidget Is Nothing) Then
                    If (oWidgetAtPoint.ParentContainer Is Nothing) Then
                        Return Nothing
                    End If
                    Return FindTheRightContainer(oWidgetAtPoint.ParentContainer, oPt, oWidget)
                End If
            End If
        End If
        If (IsAbleToParentWidgets(CType(oParentWidget, WidgetBase))) Then
            If (oParentWidget.GetDesigner().CanParentWidget(oWidget)) Then
                ' A widget cannot be dropped into itself or into a container inside it. The search
                ' restarts from its current parent, so it can only stay where it is.
                If (oWidget Is oParentWidget) OrElse IsParentOf(oWidget, oParentWidget) Then
                    If (oWidget.ParentContainer Is Nothing) Then
                        Return Nothing
                    End If
                    Return FindTheRightContainer(oWidget.ParentContainer, oPt, oWidget)
                Else
                    Return oParentWidget
                End If
            End If
        End If
        ' Reached when the candidate has no designer or refuses the widget. No further walk up the
        ' parent chain is tried.
        Return Nothing
    End Function

    ''' <summary>
    ''' Handles the onclick event for the tab order menu item. It is responsable for
    ''' entering or exiting the tab order mode.
    ''' </summary>
    Protected Sub OnTabOrder(ByVal sender As Object, ByVal e As EventArgs)
        Dim oItem As MenuCommand = TryCast(sender, MenuCommand)
        If (oItem IsNot Nothing) Then
            If oItem.Checked Then
                ExitTabOrder()
            Else
                EnterTabOrder()
            End If
            ' The check mark is toggled after the mode switches, so it ends up matching
            ' bIsInTabOrderMode.
            oItem.Checked = Not oItem.Checked
        End If
    End Sub

    ''' <summary>
    ''' Sets the ModeTab flag so it will start drawing the tab order of the widgets.
    ''' </summary>
    Protected Sub EnterTabOrder()
        bIsInTabOrderMode = True
        ' Invalidate makes the tab order numbers appear or vanish at once.
        oHostSurface.Invalidate()
    End Sub

    ''' <summary>
    ''' Resets the ModeTab flag so it won't draw any numbers anymore.
    ''' </summary>
    Protected Sub ExitTabOrder()
        bIsInTabOrderMode = False
        oHostSurface.Invalidate()
    End Sub

    ''' <summary>
    ''' Makes a list of all the glyphs that need to be placed on the 
    ''' service adorner and also adds them. This step is done inside the selection changed
    ''' event.
    ''' </summary>
    Protected Sub AddGlyphs()
        Dim bPrimary As Boolean
        Dim oDesigner As WidgetBaseDesigner
        Dim oGlyphList As List(Of Glyph)
        Dim oWidget As WidgetBase
        ' Only widgets get glyphs. Other selected components are skipped.
        For Each oBaseComponent As Component In oSelectionService.GetSelectedComponents
            oWidget = TryCast(oBaseComponent, WidgetBase)
            If Not (oWidget Is Nothing) AndAlso Not (oWidget.GetDesigner Is Nothing) Then
                oDesigner = oWidget.GetDesigner
                bPrimary = oWidget Is oSelectionService.PrimarySelection
                ' The flag lets the designer give the primary selection its own glyph set.
                oGlyphList = oDesigner.GetGlyphs(Me.BehaviorService, bPrimary)
                ' Every glyph added is also recorded here, so RemoveGlyphs takes back only glyphs
                ' this designer added.
                oGlyphs.AddRange(oGlyphList)
                oAdorner.Glyphs.AddRange(oGlyphList.ToArray)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles the selection changed event and when raised will ask the containers
    ''' designers to give the glyphs we desire and add them to the list of glyphs
    ''' drawn when it is needed.
    ''' </summary>
    Protected Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Glyphs added on change are removed on the next changing event, so each selection shows
        ' only its own glyphs.
        AddGlyphs()
    End Sub

    ''' <summary>
    ''' Removes all the glyphs added from the adorner.
    ''' </summary>
    Private Sub RemoveGlyphs()
        If (oGlyphs.Count > 0) Then
            For Each oGlyph As System.Windows.Forms.Design.Behavior.Glyph In oGlyphs
                ' Only glyphs still on the adorner are removed. The record is cleared either way.
                If (oAdorner.Glyphs.Contains(oGlyph)) Then
                    oAdorner.Glyphs.Remove(oGlyph)
                End If
            Next
            oGlyphs.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Handles the selection changing event. It just removes all the glyphs.
    ''' </summary>
    Protected Sub OnSelectionChanging(ByVal sender As Object, ByVal e As EventArgs)
        RemoveGlyphs()
    End Sub

    ''' <summary>
    ''' Initialized the designer and sets the backing store for the control we are designing.
    ''' </summary>
    ''' <param name="component">The component this designer is designing.</param>
    Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        oHostSurface = CType(component, HostSurfaceBase)
        ' Without this the drag overrides below would receive no drag events.
        EnableDragDrop(True)
        oDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
        oSelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
        ' Add handlers for the selection changed and changing events.
        AddHandler oSelectionService.SelectionChanged, AddressOf OnSelectionChanged
        AddHandler oSelectionService.SelectionChanging, AddressOf OnSelectionChanging
        If (oVerbsCollection Is Nothing) Then
            oVerbsCollection = New System.ComponentModel.Design.DesignerVerbCollection()
        End If
        ' A private adorner keeps this designer's glyphs apart from other designers' and is
        ' removed again in Dispose.
        oAdorner = New Adorner()
        BehaviorService.Adorners.Add(oAdorner)
        ' An existing handler registered as a service is reused. Otherwise one is created for this
        ' component's site.
        oMenuCommandHandler = CType(GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
        If (oMenuCommandHandler Is Nothing) Then
            oMenuCommandHandler = New WidgetMenuCommandHandler(Me.Component.Site)
        End If
    End Sub

    ''' <summary>
    ''' The dispose function. It will remove the adorner and its handler from the 
    ''' behavior service.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Unhooked so the selection service stops calling a disposed designer.
        RemoveHandler oSelectionService.SelectionChanged, AddressOf OnSelectionChanged
        RemoveHandler oSelectionService.SelectionChanging, AddressOf OnSelectionChanging
        Dim oBehaviorService As BehaviorService = Me.BehaviorService
        If Not (oBehaviorService Is Nothing) Then
            oBehaviorService.Adorners.Remove(oAdorner)
        End If
    End Sub

    ''' <summary>
    ''' Handles the mouse set cursor. Normally it will handle the widget that is moused
    ''' down.
    ''' </summary>
    Protected Overrides Sub OnSetCursor()
        ' Only the pressed widget's designer sets the cursor. With none pressed nothing is set
        ' here, and the base is not called.
        Dim oPt As Point = oHostSurface.PointToClient(Windows.Forms.Cursor.Position)
        If (oMouseDownedItem IsNot Nothing) Then
            Dim oDesigner As WidgetBaseDesigner = oMouseDownedItem.GetDesigner()
            If (oDesigner IsNot Nothing) Then
                oDesigner.OnSetCursor(oPt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This collection can be used to add more verbs.
    ''' </summary>
    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            Return oVerbsCollection
        End Get
    End Property

    ''' <summary>
    ''' Always draw a rect, no need to wait for a hit test.
    ''' </summary>
    Protected Overrides ReadOnly Property EnableDragRect() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' To handel verbs.
    ''' </summary>
    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            Dim oCol(0) As Object
            ' The root container is listed as associated, so the designer environment treats it as
            ' part of the host surface.
            oCol(0) = oHostSurface.MainContainer
            Return oCol
        End Get
    End Property

    ''' <summary>
    ''' Handles the mouse messages and passes them to the designers of the widgets.
    ''' </summary>
    ''' <param name="m">Windows message.</param>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Raw mouse messages are taken before the base designer sees them: 512 move, 513 left
        ' down, 514 left up, 515 left double click, 516 right down.
        Select Case m.Msg
            Case 515 ' WM-Double Click
                If TypeOf oSelectionService.PrimarySelection Is WidgetBase Then
                    Dim oDesigner As WidgetBaseDesigner = CType(oSelectionService.PrimarySelection, WidgetBase).GetDesigner
                    If (oDesigner IsNot Nothing) Then
                        oDesigner.DoDefaultAction()
                    End If
                    ' A double click whose primary selection is not a widget is neither handled
                    ' here nor passed to the base.
                    Exit Sub
                End If
            Case 516
                Dim oSVC As IMenuCommandService = CType(GetService(GetType(IMenuCommandService)), IMenuCommandService)
                ' Cursor.Position is in screen coordinates, which the context menu expects.
                Dim oPt As Point = Cursor.Position
                oSVC.ShowContextMenu(MenuCommands.SelectionMenu, oPt.X, oPt.Y)
                Exit Sub
            Case 512 ' Mouse movement
                OnMouseMove(Cursor.Position)
                Exit Sub
            Case 513 ' Mouse Down
                OnMouseDown(Cursor.Position)
                Exit Sub
            Case 514 ' Mouse Up
                ' There is no Exit Sub here, but the result is the same: a Case block never falls
                ' into Case Else, so the base does not see mouse up either.
                OnMouseUp()
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    ''' <summary>
    ''' Handles the mouse movement and passes it to the designer of the widget that is
    ''' moused down or else of the widget below the mouse.
    ''' </summary>
    ''' <param name="oPt">The current mouse pointer location.</param>
    Protected Friend Sub OnMouseMove(ByVal oPt As System.Drawing.Point)
        ' The screen position is converted to host client coordinates once. Widget designers
        ' always receive client points.
        Dim oLocalPt As Point = oHostSurface.PointToClient(oPt)
        ' While a widget is pressed, it keeps receiving moves even after the pointer leaves it, so
        ' a drag can follow the mouse.
        If Not (oMouseDownedItem Is Nothing) Then
            Dim oDesigner As WidgetBaseDesigner = oMouseDownedItem.GetDesigner()
            If Not (oDesigner Is Nothing) Then
                oDesigner.OnMouseMove(oLocalPt)
            End If
        Else
            Dim oWidget As WidgetBase = GetItemAtPoint(oLocalPt)
            If Not (oWidget Is Nothing) Then
                Dim oDesigner As WidgetBaseDesigner = oWidget.GetDesigner()
                If Not (oDesigner Is Nothing) Then
                    oDesigner.OnMouseMove(oLocalPt)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the mouse up. It will release the mouse downed item.
    ''' </summary>
    Protected Friend Sub OnMouseUp()
        If (oMouseDownedItem IsNot Nothing) Then
            Dim oDesigner As WidgetBaseDesigner = oMouseDownedItem.GetDesigner
            If Not (oDesigner Is Nothing) Then
                oDesigner.OnMouseUp()
            End If
            ' The pressed widget is cleared after its designer, if any, has handled the release.
            oMouseDownedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles the mouse down event and uses the superclass to hit the item below.
    ''' Then this method will check to see if the widget found implements the mouse
    ''' down method currently and will execute it.
    ''' </summary>
    Protected Friend Sub OnMouseDown(ByVal oPt As System.Drawing.Point)
        Dim oLocalPt As Point = oHostSurface.PointToClient(oPt)
        Dim oWidget As WidgetBase = GetItemAtPoint(oLocalPt)
        If Not (oWidget Is Nothing) Then
            ' The widget is recorded as pressed even without a designer, so later moves go to it
            ' and are dropped.
            oMouseDownedItem = oWidget
            Dim oDesigner As WidgetBaseDesigner = oWidget.GetDesigner()
            If Not (oDesigner Is Nothing) Then
                oDesigner.OnMouseDown(oLocalPt)
            End If
        Else
            ' A press on empty space clears any earlier pressed widget.
            oMouseDownedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' When invoked, this method will draw the draging widgets. This method can also be
    ''' used when the dragged widgets are supposed to be drawn outside of the designer
    ''' surface.
    ''' </summary>
    ''' <param name="oPt">Curront location of the mouse.</param>
    Protected Overridable Sub DrawReversibleSelection(ByVal oPt As Point)
        ' Instead of copying the hit point offset, we will simply add a negative number.
        Dim oOffsetPt As Point = oPt
        ' The frame is drawn at the pointer minus the grab offset, so the outline keeps the
        ' widget's position relative to the pointer. All dragged widgets share this origin, and
        ' only their sizes differ. DrawReversibleFrame inverts screen pixels, so drawing the same
        ' frame again erases it.
        oOffsetPt.Offset(-oDraggingSelectionVector.X, -oDraggingSelectionVector.Y)
        If Not (oDragingWidgets Is Nothing) Then
            For Each oWidget As WidgetBase In oDragingWidgets
                ControlPaint.DrawReversibleFrame( _
                    New Rectangle(oOffsetPt, oWidget.Bounds.Size), oHostSurface.BackColor, FrameStyle.Thick)
            Next
        End If
    End Sub

    Protected Overrides Sub OnPaintAdornments(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintAdornments(pe)
    End Sub

    ''' <summary>
    ''' Handles the drop event. It actually drops the draging object on the top of another
    ''' widget only if it accepts the draging widgets.
    ''' </summary>
    ''' <param name="de">The event argument, with info about the object dropped.</param>
    Protected Overrides Sub OnDragDrop(ByVal de As System.Windows.Forms.DragEventArgs)
        ' The outline at the last drag point is erased before the drop is handed on.
        DrawReversibleSelection(oLastDragOverPoint)
        ' The drop goes only to the widget last dragged over. With none, it is ignored and the
        ' base is not called.
        If Not (oDragingOverWidget Is Nothing) Then
            Dim oDesigner As WidgetBaseDesigner = oDragingOverWidget.GetDesigner
            If (oDesigner IsNot Nothing) Then
                oDesigner.OnDragDrop(de)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the drag leave event.
    ''' </summary>
    ''' <param name="e">The Event Arguments provide by the OnDragLeave method of the superclass.</param>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        bIsDragging = False
        ' Erasing uses the last stored point, so it must match the point where the outline was
        ' drawn.
        DrawReversibleSelection(oLastDragOverPoint)
        If Not (oDragingOverWidget Is Nothing) AndAlso Not (oDragingOverWidget.GetDesigner Is Nothing) Then
            oDragingOverWidget.GetDesigner.OnDragLeave(New EventArgs)
        End If
        ' Cleared so a later drop is not sent to a widget the drag already left.
        oDragingOverWidget = Nothing
    End Sub
#End Region

End Class
End Namespace
