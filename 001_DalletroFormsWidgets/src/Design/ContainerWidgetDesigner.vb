' Provides design-time support for widgets that hold child widgets. It adds verbs and a context
' menu for creating child widgets, and handles drops that move a widget within this container or
' into it. Creating and moving both run inside a designer transaction, and each change to Children
' or Location is wrapped in change-service notifications so undo and serialization record it.
' Initialize must run first, because it stores the component as Container, which AddWidget,
' GetNextTabIndex and AssociatedComponents read. The context menu is built from ProposedChildTypes
' with each item's type in Tag, and the menu items and the type picker both lead into AddWidget.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Design

Class ContainerWidgetDesigner
    Inherits WidgetBaseDesigner

    ''' <summary>
    ''' Set in Initialize; GetNextTabIndex treats Nothing here as a container with no children.
    ''' </summary>
    Protected Container As Widgets.ContainerBase
    Protected MenuItem As ToolStripMenuItem
    Protected IsDragging As Boolean = False
    ''' <summary>
    ''' Initialize creates this hover-widget verb disabled, and its handler does nothing unless a
    ''' subclass overrides OnDisabledVerbInvoked.
    ''' </summary>
    Protected DisabledVerb As System.ComponentModel.Design.DesignerVerb

    Public Overrides Sub Initialize(component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        ' This is a narrowing conversion done at run time, so a component that is not a
        ' ContainerBase throws here.
        Container = component
        Me.oVerbsCollection.Add(New System.ComponentModel.Design.DesignerVerb("Add &Widget", AddressOf AddWidgetVerbFunction))
        DisabledVerb = New System.ComponentModel.Design.DesignerVerb("Add &Hover Widget", AddressOf OnDisabledVerbInvoked)
        Me.oVerbsCollection.Add(DisabledVerb)
        ' The verb is disabled after being added, so it appears in the designer's verb list but
        ' cannot be invoked.
        DisabledVerb.Enabled = False
    End Sub

    Protected Overridable Sub OnDisabledVerbInvoked(sender As Object, e As EventArgs)
    End Sub
    Private Sub AddWidgetVerbFunction(sender As Object, e As EventArgs)
        ShowMenuContext()
    End Sub

    ''' <summary>
    ''' Creates a widget of type wt through the designer host so it gets a site and a designer, adds
    ''' it to Container, and selects it. Returns the widget, or Nothing after showing the error and
    ''' cancelling the transaction.
    ''' </summary>
    Protected Function AddWidget(wt As Type) As Widgets.WidgetBase
        Dim t As System.ComponentModel.Design.DesignerTransaction
        t = Me.oDesignerHost.CreateTransaction("Add New " & wt.FullName)
        Try
            Dim oWidget As Widgets.WidgetBase
            oWidget = oDesignerHost.CreateComponent(wt)
            ' The default caption is the short type name, e.g. Button for Widgets.Button.
            oWidget.Text = wt.Name
            ' The Changing/Changed pair around Add lets undo and the serializer record the change
            ' to Children.
            Me.oComponentChangeService.OnComponentChanging(Container, System.ComponentModel.TypeDescriptor.GetProperties(Container)("Children"))
            Container.Add(oWidget)
            Me.oComponentChangeService.OnComponentChanged(Container, System.ComponentModel.TypeDescriptor.GetProperties(Container)("Children"), Nothing, Nothing)
            Dim cd As System.ComponentModel.Design.ComponentDesigner
            cd = Me.oDesignerHost.GetDesigner(oWidget)
            ' Lets the new widget's own designer apply its defaults before the commit, so they
            ' fall into the same undo unit as the creation.
            cd.InitializeNewComponent(Nothing)
            t.Commit()
            Me.oSelectionService.SetSelectedComponents(New Object() {oWidget})
            Return oWidget
        Catch ex As Exception
            Dim oUIS As System.Windows.Forms.Design.IUIService
            oUIS = GetService(GetType(System.Windows.Forms.Design.IUIService))
            ' The error is shown only when a UI service exists; otherwise it is dropped silently.
            If oUIS IsNot Nothing Then oUIS.ShowMessage(ex.ToString())
            t.Cancel()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns one past the highest TabIndex among the direct children. For example, indices 0, 3
    ''' and 1 give 4, and no children or no container give 0.
    ''' </summary>
    Protected Friend Function GetNextTabIndex() As Integer
        Dim r As Integer = -1
        If Container IsNot Nothing Then
            Dim w As Widgets.WidgetBase
            For Each w In Container.Children
                If w.TabIndex > r Then r = w.TabIndex
            Next
        End If
        Return r + 1
    End Function

    ''' <summary>
    ''' Fixed list of child types offered directly in the context menu; other widget types are
    ''' reached through "More Widgets ...".
    ''' </summary>
    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return New Type() { _
                  GetType(Widgets.Button), _
                  GetType(Widgets.ComboBox), _
                  GetType(Widgets.Checkbox), _
                  GetType(Widgets.Hyperlink), _
                  GetType(Widgets.NumericUpDown), _
                  GetType(Widgets.Label), _
                  GetType(Widgets.ListBox), _
                  GetType(Widgets.Panel), _
                  GetType(Widgets.ProgressBar), _
                  GetType(Widgets.RadioButton), _
                  GetType(Widgets.StatusBar), _
                  GetType(Widgets.TextField), _
                  GetType(Widgets.ToolBar), _
                  GetType(Widgets.TabControl), _
                  GetType(Widgets.Splitter), _
                  GetType(Widgets.PictureBox), _
                  GetType(Widgets.MonthCalendar), _
                  GetType(Widgets.GroupBox) _
            }
        End Get
    End Property

    ''' <summary>
    ''' A rectangle at the origin with the widget's own width and height, i.e. its area in its own
    ''' coordinates.
    ''' </summary>
    Protected Friend Overridable Function GetSurfaceBounds() As Rectangle
        Return New Rectangle(0, 0, oWidget.Bounds.Width, oWidget.Bounds.Height)
    End Function

    ''' <summary>
    ''' Appends one item per proposed type after the base menu items, then a separator and the
    ''' type-browser entry.
    ''' </summary>
    Protected Overrides Sub CreateContextMenu()
        MyBase.CreateContextMenu()
        For Each te As Type In ProposedChildTypes
            Dim tsm As New ToolStripMenuItem("Add new " & te.Name)
            Dim tca() As System.Drawing.ToolboxBitmapAttribute
            ' Only the type's own ToolboxBitmap attribute is read, not an inherited one; a type
            ' without it gets a text-only item.
            tca = te.GetCustomAttributes(GetType(System.Drawing.ToolboxBitmapAttribute), False)
            If tca.Length > 0 Then
                tsm.Image = tca(0).GetImage(te)
            End If
            AddHandler tsm.Click, AddressOf OnWidgetMenuItemClick
            ' Tag carries the type to OnWidgetMenuItemClick, which passes it to AddWidget.
            tsm.Tag = te
            oContextMenu.Items.Add(tsm)
        Next
        oContextMenu.Items.Add("-")
        Dim m As New ToolStripMenuItem("More Widgets ...")
        AddHandler m.Click, AddressOf OnBrowseWidgetsClick
        oContextMenu.Items.Add(m)
    End Sub
    ''' <summary>
    ''' True when w appears anywhere on potAncestor's parent chain, i.e. w contains potAncestor;
    ''' potAncestor itself is not counted. The walk stops at the first widget with no
    ''' ParentContainer.
    ''' </summary>
    Protected Function IsAncestor(w As Widgets.WidgetBase, potAncestor As Widgets.WidgetBase) As Boolean
        While potAncestor.ParentContainer IsNot Nothing
            If potAncestor.ParentContainer Is w Then Return True
            potAncestor = potAncestor.ParentContainer
        End While
        Return False
    End Function

    ''' <summary>
    ''' Offers every widget type the discovery service reports whose own WidgetAttribute has
    ''' DesignTimeVisible set; types without the attribute are left out. Does nothing when the
    ''' service is unavailable, and adds nothing if the dialog is cancelled or no type is picked.
    ''' </summary>
    Protected Sub OnBrowseWidgetsClick(sender As Object, e As EventArgs)
        Dim tds As System.ComponentModel.Design.ITypeDiscoveryService
        tds = GetService(GetType(System.ComponentModel.Design.ITypeDiscoveryService))
        If tds Is Nothing Then Exit Sub
        Dim tc As System.Collections.ICollection = tds.GetTypes(GetType(Widgets.WidgetBase), True)
        Dim te As System.Collections.IEnumerator = tc.GetEnumerator()
        Dim tt As New List(Of Type)
        While te.MoveNext()
            Dim tw() As Widgets.WidgetAttribute = (te.Current).GetCustomAttributes(GetType(Widgets.WidgetAttribute), False)
            If tw.Length > 0 Then
                If tw(0).DesignTimeVisible Then
                    tt.Add(te.Current)
                End If
            End If
        End While
        Using f As New TypePickerDialog
            f.SetAvailableTypes(tt)
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                If f.GetSelectedType IsNot Nothing Then
                    AddWidget(f.GetSelectedType)
                End If
            End If
        End Using
    End Sub

    Protected Sub OnWidgetMenuItemClick(sender As Object, e As EventArgs)
        AddWidget(DirectCast(DirectCast(sender, Windows.Forms.ToolStripMenuItem).Tag, Type))
    End Sub
    ''' <summary>
    ''' Any widget component can be parented; all other components are refused.
    ''' </summary>
    Public Overrides Function CanParentWidget(c As System.ComponentModel.Component) As Boolean
        If TypeOf (c) Is Widgets.WidgetBase Then Return True
        Return False
    End Function


    ''' <summary>
    ''' Accepts drag data only when it holds a WidgetBase array under that array type's full name as
    ''' the format.
    ''' </summary>
    Protected Overloads Overrides Function CanParent(data As System.Windows.Forms.IDataObject) As Boolean
        If data.GetDataPresent(GetType(Widgets.WidgetBase()).FullName) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Removes every currently selected component from the selection, so the next
    ''' SetSelectedComponents starts from an empty selection.
    ''' </summary>
    Protected Sub RemoveSelection()
        If oSelectionService IsNot Nothing Then
            oSelectionService.SetSelectedComponents(oSelectionService.GetSelectedComponents, System.ComponentModel.Design.SelectionTypes.Remove)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on the first widget in the data object. The drop is ignored unless that widget has
    ''' a parent, is not this container, and is not one of this container's ancestors.
    ''' </summary>
    Public Overrides Sub OnDragDrop(e As System.Windows.Forms.DragEventArgs)
        Me.bDraggingOver = False
        Dim dob As WidgetDataObject
        dob = TryCast(e.Data, WidgetDataObject)
        If dob IsNot Nothing Then
            If dob.WidgetList.Count > 0 Then
                Dim w As Widgets.WidgetBase
                Dim oNewCont, oContW As Widgets.ContainerBase
                w = dob.WidgetList(0)
                oNewCont = CType(oWidget, Widgets.ContainerBase)
                oContW = w.ParentContainer
                ' The IsAncestor test keeps a container from being dropped into its own subtree,
                ' which would make the parent chain a cycle.
                If w IsNot Nothing AndAlso oNewCont IsNot Nothing AndAlso oContW IsNot Nothing AndAlso w IsNot oNewCont AndAlso Not IsAncestor(w, oNewCont) Then
                    Dim oDT As System.ComponentModel.Design.DesignerTransaction
                    oDT = Me.oDesignerHost.CreateTransaction("Move Widget(s) " & w.ToString)
                    If oNewCont Is oContW Then
                        '' New parent is old parent - why does drop occur?
                        '' Let's just translate coordinates
                        Dim l As Point = w.Location
                        ' Same parent: shift by how far the mouse moved since the drag began. E.g.
                        ' Location (10,20), drop at client (150,80) and InitialMousePos (100,50)
                        ' give (60,50).
                        Dim oldLoc As Point = l
                        Dim pt As New Point(e.X, e.Y)
                        pt = oWidget.HostSurface.PointToClient(pt)
                        l.Offset(pt.X - dob.InitialMousePos.X, pt.Y - dob.InitialMousePos.Y)
                        Me.oComponentChangeService.OnComponentChanging(w, System.ComponentModel.TypeDescriptor.GetProperties(w)("Location"))
                        w.Location = l
                        Me.oComponentChangeService.OnComponentChanged(w, System.ComponentModel.TypeDescriptor.GetProperties(w)("Location"), oldLoc, l)
                        Me.RemoveSelection()
                        Me.oSelectionService.SetSelectedComponents(New Object() {w}, System.ComponentModel.Design.SelectionTypes.Click)
                        ' Repaints the parent so the widget is drawn at its new place.
                        oContW.Invalidate()
                    Else
                        '' Move widgets from old parent to new parent (newContainer)
                        Me.oComponentChangeService.OnComponentChanging(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"))
                        ' Removal from the old parent and addition to the new one each get their
                        ' own notification pair, so both Children changes are recorded in the one
                        ' transaction.
                        oContW.Remove(w)
                        Me.oComponentChangeService.OnComponentChanged(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"), Nothing, Nothing)
                        Me.oComponentChangeService.OnComponentChanging(oNewCont, System.ComponentModel.TypeDescriptor.GetProperties(oNewCont)("Children"))
                        oNewCont.Add(w)
                        Me.oComponentChangeService.OnComponentChanged(oNewCont, System.ComponentModel.TypeDescriptor.GetProperties(oNewCont)("Children"), Nothing, Nothing)

                        '' Re-Parent controls
                        Dim pt As New Point(e.X, e.Y)

                        pt = oWidget.HostSurface.PointToClient(pt)
                        '' Translate by absolute coords of new parent widget, so we have coords relative to parent
                        Dim newParPos As Point = oNewCont.BoundsInSurface.Location
                        Dim W_OldLoc As Point = w.Location
                        ' E.g. drop at surface point (200,150), new parent at (50,40) and Vector
                        ' (5,5) give Location (145,105).
                        pt.Offset(-newParPos.X, -newParPos.Y)
                        pt.Offset(0 - dob.Vector.X, 0 - dob.Vector.Y)

                        Me.oComponentChangeService.OnComponentChanging(w, System.ComponentModel.TypeDescriptor.GetProperties(w)("Location"))
                        w.Location = pt
                        Me.oComponentChangeService.OnComponentChanged(w, System.ComponentModel.TypeDescriptor.GetProperties(w)("Location"), W_OldLoc, pt)
                        Me.RemoveSelection()
                        Me.oSelectionService.SetSelectedComponents(New Object() {w}, System.ComponentModel.Design.SelectionTypes.Click)
                    End If
                    ' One commit makes the reparenting, the location change and the reselection a
                    ' single undo step.
                    oDT.Commit()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the children as associated components, so designer operations on this container also
    ''' include them.
    ''' </summary>
    Public Overrides ReadOnly Property AssociatedComponents() As ICollection
        Get
            Return Container.Children
        End Get
    End Property

End Class

End Namespace
