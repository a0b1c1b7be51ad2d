' Replaces the designer's standard delete, paste, arrow-key move and size, alignment and tab-order
' commands with widget-aware versions while the selection holds only widgets, and puts the host's
' own commands back when the selection leaves widgets. The constructor fetches the selection,
' component-change and designer-host services, hooks their events, registers the handler as a host
' service and snapshots both command sets. Selection events swap commandList and disabledVerbList
' in the menu command service. The replacements edit widgets through change notifications and
' designer transactions so the designer records them. Paste depends on OnComponentAdded firing
' during the host's paste, and removing the last HostSurfaceBase tears everything down.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Design
Imports System.Windows.Forms.Design

Friend NotInheritable Class WidgetMenuCommandHandler
    ''' <summary>
    ''' Holds the provider given to the constructor; the menu command service is looked up from it
    ''' again on every use rather than kept in a field.
    ''' </summary>
    Private sp As IServiceProvider
    ''' <summary>
    ''' Each of these three stays Nothing when the provider does not offer that service, and the
    ''' event hooks for that service are then skipped.
    ''' </summary>
    Private ss As ISelectionService
    Private sc As IComponentChangeService
    Private sd As IDesignerHost

    ''' <summary>
    ''' Private state
    ''' </summary>
    Private commandList As New List(Of MenuCommand)
    ''' <summary>
    ''' Holds this class's own MenuCommand objects, 21 of them, one for each CommandID captured in
    ''' commandList and each bound to a widget-aware handler. These are the commands installed while
    ''' only widgets are selected, and commandList holds the host commands they stand in for.
    ''' </summary>
    Private disabledVerbList As New List(Of MenuCommand)
    Private menuVisible As Boolean = False
    ''' <summary>
    ''' Methods that need a MenuCommand declare a local of the same name that shadows this field;
    ''' only MenuCommandSet_Dispose touches the field itself.
    ''' </summary>
    Private MC As MenuCommand
    ''' <summary>
    ''' Set by OnPasteSelectedInvoked just before it runs the host paste, and cleared by
    ''' OnComponentAdded at the first widget added, so only that widget is captured.
    ''' </summary>
    Private pasting As Boolean = False
    Private topContainer As ContainerBase = Nothing
    ''' <summary>
    ''' When True, OnSelectionChanged leaves the command slots alone; OnDisableMenuItems resets it
    ''' to False.
    ''' </summary>
    Private topContainerBeingDragged As Boolean = False
    ''' <summary>
    ''' The primary selection at paste time; it decides which container receives the pasted widget.
    ''' </summary>
    Private drawContainer_FirstSelectedWidget As WidgetBase
    ''' <summary>
    ''' Filled by OnComponentAdded during a paste; if the paste adds no widget it stays Nothing and
    ''' OnPasteSelectedInvoked stops after the host paste.
    ''' </summary>
    Private drawContainer_CurrentlyDrawnWidget As WidgetBase
    Private drawContainer_Count As Integer
    ''' <summary>
    ''' These two flags and drawContainer_Count are read and written only through the Get/Set pairs
    ''' below; no other method here consults them.
    ''' </summary>
    Private snaplineVisibilityBuffer As Boolean = False
    Private tabStopVisibilityBuffer As Boolean = False

    ''' <summary>
    ''' The order matters: services first, because the hooks and both list builders need them, then
    ''' the hooks, then the two command lists.
    ''' </summary>
    Public Sub New(ByVal se As IServiceProvider)
        sp = se
        ' get the services we will use into local state
        ss = DirectCast(sp.GetService(GetType(ISelectionService)), ISelectionService)
        sd = DirectCast(sp.GetService(GetType(IDesignerHost)), IDesignerHost)
        sc = DirectCast(sp.GetService(GetType(IComponentChangeService)), IComponentChangeService)

        If ss IsNot Nothing Then
            ' hook the selection changed events to reset commandList
            AddHandler ss.SelectionChanged, AddressOf OnSelectionChanged
            AddHandler ss.SelectionChanging, AddressOf OnSelectionChanging
        End If

        ' hook our component change handlers to keep the menu in sync
        If sc IsNot Nothing Then
            AddHandler sc.ComponentRemoved, AddressOf OnComponentRemoved
            AddHandler sc.ComponentAdded, AddressOf OnComponentAdded
            AddHandler sc.ComponentRemoving, AddressOf OnComponentRemoving
        End If

        ' advertise ourselves as a service in case others wnat to use our functions
        If sd IsNot Nothing Then
            ' do we already exist (re-instantiation of form)
            Dim lookup As WidgetMenuCommandHandler
            ' A form reopened on the same host finds the earlier handler still registered; this
            ' instance then skips registration but still hooks events and builds its own lists.
            lookup = DirectCast(sd.GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
            If lookup Is Nothing Then
                ' no... so register ourselves
                DirectCast(sd, IServiceContainer).AddService(GetType(WidgetMenuCommandHandler), Me)
            End If
        End If

        ' GetStandardCommands snapshots whatever commands the menu service holds at this moment.
        ' It must run before OnSelectionChanged first swaps the slots, or it would capture
        ' replacements instead of the host's commands.
        GetDisabledCommands()
        GetStandardCommands()
    End Sub

    ''' <summary>
    ''' Returns tabStopVisibilityBuffer, which only SetHasPendingChanges writes; it starts False.
    ''' </summary>
    Public Function GetHasPendingChanges() As Boolean
        Return tabStopVisibilityBuffer
    End Function

    Public Sub SetHasPendingChanges(ByVal value As Boolean)
        tabStopVisibilityBuffer = value
    End Sub

    ''' <summary>
    ''' Returns snaplineVisibilityBuffer, which only SetIsCopying writes; it starts False.
    ''' </summary>
    Public Function GetIsCopying() As Boolean
        Return snaplineVisibilityBuffer
    End Function

    Public Sub SetIsCopying(ByVal value As Boolean)
        snaplineVisibilityBuffer = value
    End Sub

    ''' <summary>
    ''' Returns drawContainer_Count, which is 0 until SetStepSize stores a value.
    ''' </summary>
    Public Function GetStepSize() As Integer
        Return drawContainer_Count
    End Function

    Public Sub SetStepSize(ByVal value As Integer)
        drawContainer_Count = value
    End Sub

    ''' <summary>
    ''' FindCommand returns Nothing for an ID the service holds no command for, so entries can be
    ''' Nothing, and every loop over commandList checks for that. Clear makes a repeated call
    ''' rebuild the list rather than append to it. Without a menu service the list stays empty.
    ''' </summary>
    Private Sub GetStandardCommands()
        Dim MCS As IMenuCommandService = DirectCast(sp.GetService(GetType(IMenuCommandService)), IMenuCommandService)
        If MCS IsNot Nothing Then
            commandList.Clear()

            commandList.Add(MCS.FindCommand(StandardCommands.Delete))

            commandList.Add(MCS.FindCommand(MenuCommands.KeyMoveLeft))
            commandList.Add(MCS.FindCommand(MenuCommands.KeyMoveRight))
            commandList.Add(MCS.FindCommand(MenuCommands.KeyMoveUp))
            commandList.Add(MCS.FindCommand(MenuCommands.KeyMoveDown))

            commandList.Add(MCS.FindCommand(StandardCommands.Paste))

            commandList.Add(MCS.FindCommand(MenuCommands.KeySizeHeightDecrease))
            commandList.Add(MCS.FindCommand(MenuCommands.KeySizeHeightIncrease))
            commandList.Add(MCS.FindCommand(MenuCommands.KeySizeWidthDecrease))
            commandList.Add(MCS.FindCommand(MenuCommands.KeySizeWidthIncrease))

            commandList.Add(MCS.FindCommand(StandardCommands.AlignLeft))
            commandList.Add(MCS.FindCommand(StandardCommands.AlignBottom))
            commandList.Add(MCS.FindCommand(StandardCommands.AlignHorizontalCenters))
            commandList.Add(MCS.FindCommand(StandardCommands.AlignRight))
            commandList.Add(MCS.FindCommand(StandardCommands.AlignTop))
            commandList.Add(MCS.FindCommand(StandardCommands.AlignVerticalCenters))
            commandList.Add(MCS.FindCommand(StandardCommands.SizeToControlHeight))
            commandList.Add(MCS.FindCommand(StandardCommands.SizeToControl))
            commandList.Add(MCS.FindCommand(StandardCommands.SizeToControlWidth))
            commandList.Add(MCS.FindCommand(StandardCommands.VertSpaceMakeEqual))

            commandList.Add(MCS.FindCommand(StandardCommands.TabOrder))
        End If
    End Sub

    ''' <summary>
    ''' Binds each CommandID to a handler here. Delete and Paste get their own handlers and TabOrder
    ''' gets the tab-order toggle. The eight arrow move and size keys go to OnVerbInvoked, and the
    ''' ten align and size-to commands go to OnAlignRectanglesInvoked. Unlike GetStandardCommands,
    ''' this does not clear the list first.
    ''' </summary>
    Private Sub GetDisabledCommands()
        disabledVerbList.Add(New MenuCommand(AddressOf OnDeleteInvoked, StandardCommands.Delete))
        disabledVerbList.Add(New MenuCommand(AddressOf OnSnaplineVisibilityInvoked, StandardCommands.TabOrder))

        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeyMoveLeft))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeyMoveRight))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeyMoveUp))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeyMoveDown))

        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeySizeHeightDecrease))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeySizeHeightIncrease))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeySizeWidthDecrease))
        disabledVerbList.Add(New MenuCommand(AddressOf OnVerbInvoked, MenuCommands.KeySizeWidthIncrease))

        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignLeft))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignBottom))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignHorizontalCenters))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignRight))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignTop))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.AlignVerticalCenters))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.SizeToControlHeight))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.SizeToControl))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.SizeToControlWidth))
        disabledVerbList.Add(New MenuCommand(AddressOf OnAlignRectanglesInvoked, StandardCommands.VertSpaceMakeEqual))

        disabledVerbList.Add(New MenuCommand(AddressOf OnPasteSelectedInvoked, StandardCommands.Paste))
    End Sub

    ''' <summary>
    ''' Sets the Disabled state of menu items
    ''' </summary>
    Private Sub OnDisableMenuItems()
        ' Undoes the swap. It removes each replacement, then re-adds a captured host command only
        ' where its slot is empty, so a command already present is not added twice. Any exception
        ' from the service is swallowed and ends the loops at that point.
        Dim MCS As IMenuCommandService = DirectCast(sp.GetService(GetType(IMenuCommandService)), IMenuCommandService)
        If MCS IsNot Nothing Then
            Try
                For Each disableCommand As MenuCommand In disabledVerbList
                    MCS.RemoveCommand(disableCommand)
                Next

                For Each cmd As MenuCommand In commandList
                    If cmd IsNot Nothing AndAlso MCS.FindCommand(cmd.CommandID) Is Nothing Then
                        MCS.AddCommand(cmd)
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Runs whether or not the loops finished, but only when the menu service exists.
            topContainerBeingDragged = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes depth-first, so children are destroyed before their container. For example, a
    ''' container with two children destroys child 1, then child 0, then itself.
    ''' </summary>
    Private Sub OnDeleteInvoked(ByVal w As WidgetBase)
        ' if a container, first delete all children
        Dim container As ContainerBase = TryCast(w, ContainerBase)
        If container IsNot Nothing Then
            ' Walks from the last index down so that, if destroying a child removes it from
            ' Children, the indices still to be visited stay valid.
            For i = container.Children.Count - 1 To 0 Step -1
                OnDeleteInvoked(container.Children(i))
            Next i
        End If
        ' A widget without a designer is not destroyed, although its children have already been
        ' visited above.
        If w.GetDesigner IsNot Nothing Then
            sd.DestroyComponent(w)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every deletable widget in the selection inside one transaction, so a single undo
    ''' step covers them all.
    ''' </summary>
    Private Sub OnDeleteInvoked(ByVal sender As Object, ByVal e As EventArgs)
        If sd IsNot Nothing Then
            Dim dt As System.ComponentModel.Design.DesignerTransaction
            dt = sd.CreateTransaction("Delete selected widget(s)")
            Try
                If ss IsNot Nothing Then
                    ' The selection is copied first because destroying components can change the
                    ' selection while it is being enumerated.
                    Dim theComponents As New List(Of Component)
                    For Each comp As IComponent In ss.GetSelectedComponents()
                        theComponents.Add(DirectCast(comp, Component))
                    Next
                    ' recursively delete the component and all children
                    For Each selecteditem As Component In theComponents
                        If TypeOf selecteditem Is WidgetBase Then
                            Dim item As WidgetBase = DirectCast(selecteditem, WidgetBase)
                            ' IsDeletable comes from the widget's designer; widgets without a
                            ' designer and non-widget components are skipped.
                            If item.GetDesigner() IsNot Nothing AndAlso item.GetDesigner().IsDeletable() = True Then
                                ' The host surface's main container is never deleted, even when it
                                ' is selected and deletable.
                                If DirectCast(item.HostSurface, HostSurfaceBase).MainContainer Is item Then
                                    Continue For
                                Else
                                    OnDeleteInvoked(item)
                                End If
                            End If
                        End If
                    Next
                End If
                dt.Commit()
            Catch ex As Exception
                ' Any failure, including a selected object that is not a Component, shows the
                ' exception text and cancels the transaction instead of committing it.
                MessageBox.Show(ex.ToString)
                dt.Cancel()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets InTabOrderMode on the designer of every HostSurfaceBase in the host's container and
    ''' invalidates that surface so it repaints in or out of tab-order mode. Components of other
    ''' types are skipped.
    ''' </summary>
    Private Sub OnTabStopChange(ByVal visible As Boolean)
        If sd IsNot Nothing Then
            For Each c As IComponent In sd.Container.Components
                If TypeOf c Is HostSurfaceBase Then
                    Dim vd As HostSurfaceBaseDesigner
                    vd = DirectCast(sd.GetDesigner(c), HostSurfaceBaseDesigner)
                    If vd IsNot Nothing Then
                        vd.InTabOrderMode = visible
                        DirectCast(c, Control).Invalidate()
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub OnEnableTabStops()
        OnTabStopChange(True)
    End Sub

    Private Sub OnDisableTabStops()
        OnTabStopChange(False)
    End Sub

    ''' <summary>
    ''' Bound to StandardCommands.TabOrder, with the Checked state tracking the mode. A checked
    ''' command turns tab-order mode off and an unchecked one turns it on, and then Checked is
    ''' flipped to match. Invoke passes the command itself as sender.
    ''' </summary>
    Private Sub OnSnaplineVisibilityInvoked(ByVal sender As Object, ByVal e As EventArgs)
        Dim MC As MenuCommand = TryCast(sender, MenuCommand)
        If MC IsNot Nothing Then
            If MC.Checked Then
                OnDisableTabStops()
            Else
                OnEnableTabStops()
            End If
            MC.Checked = Not MC.Checked
        End If
    End Sub

    ''' <summary>
    ''' Installs the replacements. It first removes whatever command currently fills each captured
    ''' slot, then adds this class's command for each empty slot. Removal goes through FindCommand,
    ''' so it also removes a replacement left by an earlier swap, and repeated calls end in the same
    ''' state.
    ''' </summary>
    Private Sub OnSelectionChanged()
        ' build a list of commands to enable and disable based on the selected components
        If topContainerBeingDragged = True Then
            Exit Sub
        End If

        ' get our menu service
        Dim MCS As IMenuCommandService
        MCS = DirectCast(sp.GetService(GetType(IMenuCommandService)), IMenuCommandService)
        If MCS IsNot Nothing Then
            For Each disableCommand As MenuCommand In commandList
                If disableCommand IsNot Nothing AndAlso MCS.FindCommand(disableCommand.CommandID) IsNot Nothing Then
                    MCS.RemoveCommand(MCS.FindCommand(disableCommand.CommandID))
                End If
            Next

            Try
                For Each disableCommand As MenuCommand In disabledVerbList
                    If MCS.FindCommand(disableCommand.CommandID) Is Nothing Then
                        MCS.AddCommand(disableCommand)
                    End If
                Next
            Catch ex As Exception
                ' A failure is shown in a message box, and the replacements after it in the list
                ' are not added.
                MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Repaints the widget's host surface; OnAlignRectanglesInvoked calls this after committing so
    ''' the moved widgets redraw. It overloads the event handler of the same name, which takes
    ''' (sender, e).
    ''' </summary>
    Private Sub OnComponentRemoved(ByVal w As WidgetBase)
        If w.HostSurface IsNot Nothing Then
            w.HostSurface.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Aligns or sizes every other selected widget to the primary selection, which itself stays
    ''' put. It needs a primary widget and at least one other widget; otherwise nothing happens and
    ''' no transaction is opened.
    ''' </summary>
    Private Sub OnAlignRectanglesInvoked(ByVal sender As Object, ByVal e As EventArgs)
        Dim MC As MenuCommand
        ' Invoke passes the MenuCommand as sender, and its CommandID picks the case below.
        MC = DirectCast(sender, MenuCommand)

        Dim selectedWidgets As New List(Of WidgetBase)
        Dim primaryWidget As WidgetBase = TryCast(ss.PrimarySelection, WidgetBase)
        If primaryWidget Is Nothing Then
            Exit Sub
        Else
            For Each c As Component In ss.GetSelectedComponents
                ' The primary is only the reference, so it and any non-widget components are left
                ' out of the list.
                If c IsNot ss.PrimarySelection Then
                    Dim item As WidgetBase
                    item = TryCast(c, WidgetBase)
                    If item IsNot Nothing Then
                        selectedWidgets.Add(item)
                    End If
                End If
            Next
            If selectedWidgets.Count > 0 Then
                ' The label counts the primary too: two other widgets give "Aligning Widgets (3 in
                ' Total)".
                Dim dt As DesignerTransaction = sd.CreateTransaction("Aligning Widgets (" & CStr(selectedWidgets.Count + 1) & " in Total)")
                Select Case MC.CommandID.ID
                    Case StandardCommands.AlignLeft.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                ' Each case brackets its edit with NotifyPropertyChanging and
                                ' NotifyPropertyChanged, passing the old value saved beforehand,
                                ' so the change is recorded inside the transaction. Widgets
                                ' without a designer are skipped.
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                item.Left = primaryWidget.Left
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.AlignVerticalCenters.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                ' Centres horizontally on the primary: Left 100, Width 80 and an
                                ' item Width 40 give 100 + 40 - 20 = 120. The divisions are
                                ' floating point and CInt rounds halves to even, so an 81-wide
                                ' primary gives 120.5, stored as 120.
                                item.Left = CInt(primaryWidget.Left + primaryWidget.Width / 2 - item.Width / 2)
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.AlignRight.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                ' Right edges meet: a primary at Left 100 with Width 80 has Right
                                ' 180, so a 40-wide item gets Left 140.
                                item.Left = primaryWidget.Bounds.Right - item.Width
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.AlignBottom.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                ' Bottom edges meet: a primary at Top 50 with Height 30 has Bottom
                                ' 80, so a 20-high item gets Top 60.
                                item.Top = primaryWidget.Bounds.Bottom - item.Height
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.AlignTop.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                item.Top = primaryWidget.Top
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.AlignHorizontalCenters.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Location"))
                                Dim ov As Point = item.Location
                                ' Centres vertically on the primary by the same arithmetic and
                                ' rounding as the horizontal centre case.
                                item.Top = CInt(primaryWidget.Top + primaryWidget.Height / 2 - item.Height / 2)
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Location"), ov, item.Location)
                            End If
                        Next
                    Case StandardCommands.SizeToControlHeight.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                ' The size cases change Height, Width or both, but the
                                ' notifications always carry the whole old and new Size.
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Size"))
                                Dim ov As Size = item.Size
                                item.Height = primaryWidget.Height
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Size"), ov, item.Size)
                            End If
                        Next
                    Case StandardCommands.SizeToControl.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Size"))
                                Dim ov As Size = item.Size
                                item.Size = primaryWidget.Size
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Size"), ov, item.Size)
                            End If
                        Next
                    Case StandardCommands.SizeToControlWidth.ID
                        For Each item In selectedWidgets
                            If item.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = item.GetDesigner
                                vd.NotifyPropertyChanging(item, TypeDescriptor.GetProperties(item)("Size"))
                                Dim ov As Size = item.Size
                                item.Width = primaryWidget.Width
                                vd.NotifyPropertyChanged(item, TypeDescriptor.GetProperties(item)("Size"), ov, item.Size)
                            End If
                        Next
                End Select
                dt.Commit()
                ' Runs only after the commit, and only the primary's host surface is invalidated.
                OnComponentRemoved(primaryWidget)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the host's captured command for the given ID, so the host's own behaviour still
    ''' executes while a replacement fills the slot. CommandIDs are compared with Is, by reference,
    ''' so only a captured command holding that very CommandID instance matches. With no match
    ''' nothing runs.
    ''' </summary>
    Private Sub OnEmulateMenuItem(ByVal verbCommand As CommandID)
        For Each cmd As MenuCommand In commandList
            If cmd IsNot Nothing AndAlso cmd.CommandID Is verbCommand Then
                cmd.Invoke()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub OnPasteSelectedInvoked(ByVal sender As Object, ByVal e As EventArgs)
        ' Both must be set before the host paste runs, because OnComponentAdded fills
        ' drawContainer_CurrentlyDrawnWidget only while pasting is True.
        pasting = True
        drawContainer_CurrentlyDrawnWidget = Nothing

        ' try get the selected component
        If ss IsNot Nothing Then
            drawContainer_FirstSelectedWidget = TryCast(ss.PrimarySelection, WidgetBase)
        Else
            ss = Nothing
        End If

        ' update ourselves and wait for the change event
        OnEmulateMenuItem(StandardCommands.Paste)

        ' By now the host paste has run, and a widget here is the first one it created. Only that
        ' widget is repositioned and selected.
        If drawContainer_CurrentlyDrawnWidget IsNot Nothing Then
            ' A selected container takes the widget if its designer can parent it. Otherwise, and
            ' for a selected plain widget, the selected widget's parent container takes it. A
            ' container that cannot parent it and has no parent stays the target, and a plain
            ' widget without a parent gives no target.
            Dim targetContainer As ContainerBase = TryCast(drawContainer_FirstSelectedWidget, ContainerBase)
            If targetContainer Is Nothing Then
                If drawContainer_FirstSelectedWidget IsNot Nothing AndAlso drawContainer_FirstSelectedWidget.ParentContainer IsNot Nothing Then
                    targetContainer = drawContainer_FirstSelectedWidget.ParentContainer
                End If
            Else
                ' A selected container's designer is cast to ContainerWidgetDesigner; a designer
                ' of another type throws InvalidCastException here.
                Dim containerDesigner As ContainerWidgetDesigner = DirectCast(drawContainer_FirstSelectedWidget.GetDesigner(), ContainerWidgetDesigner)
                If Not containerDesigner.CanParentWidget(drawContainer_CurrentlyDrawnWidget) AndAlso drawContainer_FirstSelectedWidget.ParentContainer IsNot Nothing Then
                    targetContainer = drawContainer_FirstSelectedWidget.ParentContainer
                End If
            End If

            If targetContainer IsNot Nothing Then
                Dim vd As WidgetBaseDesigner = drawContainer_CurrentlyDrawnWidget.GetDesigner()
                If vd IsNot Nothing Then
                    Dim ov As Point = drawContainer_CurrentlyDrawnWidget.Location
                    ' Location and Text are announced before editing and completed with their
                    ' saved old values, so both edits are recorded. Text becomes the site name the
                    ' host assigned to the new component.
                    vd.NotifyPropertyChanging(drawContainer_CurrentlyDrawnWidget, TypeDescriptor.GetProperties(drawContainer_CurrentlyDrawnWidget)("Location"))
                    Dim ot As String = drawContainer_CurrentlyDrawnWidget.Text
                    vd.NotifyPropertyChanging(drawContainer_CurrentlyDrawnWidget, TypeDescriptor.GetProperties(drawContainer_CurrentlyDrawnWidget)("Text"))
                    drawContainer_CurrentlyDrawnWidget.Text = drawContainer_CurrentlyDrawnWidget.Site.Name
                    vd.NotifyPropertyChanged(drawContainer_CurrentlyDrawnWidget, TypeDescriptor.GetProperties(drawContainer_CurrentlyDrawnWidget)("Text"), ot, drawContainer_CurrentlyDrawnWidget.Text)
                    targetContainer.Add(drawContainer_CurrentlyDrawnWidget)
                    ' The offset is applied after Add, moving the widget 10 pixels right and down
                    ' from where it sits once added; for example, (30, 40) becomes (40, 50).
                    drawContainer_CurrentlyDrawnWidget.Left += 10
                    drawContainer_CurrentlyDrawnWidget.Top += 10
                    vd.NotifyPropertyChanged(drawContainer_CurrentlyDrawnWidget, TypeDescriptor.GetProperties(drawContainer_CurrentlyDrawnWidget)("Location"), ov, drawContainer_CurrentlyDrawnWidget.Location)
                End If
                If ss IsNot Nothing Then
                    ' The pasted widget becomes the selection, so the next command acts on it.
                    ss.SetSelectedComponents(New Object() {drawContainer_CurrentlyDrawnWidget})
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nudges only the primary selection, by one pixel per key. The arrow commands move Left or Top
    ''' and the size commands change Height or Width; other selected widgets stay put.
    ''' </summary>
    Private Sub OnVerbInvoked(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmd As MenuCommand
        cmd = DirectCast(sender, MenuCommand)
        If ss IsNot Nothing Then
            Dim Selection As Component = TryCast(ss.PrimarySelection, Component)
            If Selection IsNot Nothing Then
                Dim w As WidgetBase = TryCast(Selection, WidgetBase)

                If w IsNot Nothing Then
                    Select Case cmd.CommandID.ID
                        Case System.Windows.Forms.Design.MenuCommands.KeyMoveLeft.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Left"))
                                w.Left -= 1
                                ' The old value is rebuilt from the new one, so Left 50 becomes 49
                                ' and is reported as a change from 50 to 49.
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Left"), w.Left + 1, w.Left)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeyMoveRight.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Left"))
                                w.Left += 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Left"), w.Left - 1, w.Left)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeyMoveDown.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Top"))
                                w.Top += 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Top"), w.Top - 1, w.Top)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeyMoveUp.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Top"))
                                w.Top -= 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Top"), w.Top + 1, w.Top)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeySizeHeightDecrease.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Height"))
                                w.Height -= 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Height"), w.Height + 1, w.Height)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeySizeHeightIncrease.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Height"))
                                w.Height += 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Height"), w.Height - 1, w.Height)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeySizeWidthDecrease.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Width"))
                                w.Width -= 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Width"), w.Width + 1, w.Width)
                            End If
                        Case System.Windows.Forms.Design.MenuCommands.KeySizeWidthIncrease.ID
                            If w.GetDesigner IsNot Nothing Then
                                Dim vd As WidgetBaseDesigner = w.GetDesigner
                                vd.NotifyPropertyChanging(w, TypeDescriptor.GetProperties(w)("Width"))
                                w.Width += 1
                                vd.NotifyPropertyChanged(w, TypeDescriptor.GetProperties(w)("Width"), w.Width - 1, w.Width)
                            End If
                    End Select
                    ' The parent container, not the host surface, is repainted, so the old and new
                    ' positions inside it redraw.
                    If w.ParentContainer IsNot Nothing Then w.ParentContainer.Invalidate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hooked and unhooked together with the other component-change events; it does nothing.
    ''' </summary>
    Private Sub OnComponentRemoving(ByVal sender As Object, ByVal e As ComponentEventArgs)
    End Sub

    ''' <summary>
    ''' Captures only the first widget added while pasting is True and clears the flag, so later
    ''' widgets from the same paste are not captured.
    ''' </summary>
    Private Sub OnComponentAdded(ByVal sender As Object, ByVal e As ComponentEventArgs)
        'check, if we just pasted some widgets, made by push on Ctrl-V or by the menu popup
        If TypeOf e.Component Is WidgetBase AndAlso pasting = True Then
            drawContainer_CurrentlyDrawnWidget = DirectCast(e.Component, WidgetBase)
            pasting = False
        End If
    End Sub

    ''' <summary>
    ''' Here we need logic to detect when the last form in our project gets closed
    ''' </summary>
    Private Sub OnComponentRemoved(ByVal sender As Object, ByVal e As ComponentEventArgs)
        ' Teardown runs once no HostSurfaceBase remains in the host's container, in every
        ' handler instance.
        Dim allformsClosed As Boolean = True
        For Each c As IComponent In sd.Container.Components
            If TypeOf c Is HostSurfaceBase Then
                allformsClosed = False
                Exit For
            End If
        Next

        If allformsClosed = True Then
            ' OnDisableMenuItems must come before MenuCommandSet_Dispose, which sets both command
            ' lists to Nothing. In the reverse order the restore loops would fail, and the host's
            ' commands would not come back.
            OnDisableMenuItems()
            MenuCommandSet_Dispose()
            ' Unregistering last; this instance has unhooked its events, so it runs this teardown
            ' only once.
            DirectCast(sd, IServiceContainer).RemoveService(GetType(WidgetMenuCommandHandler))
        End If
    End Sub

    ''' <summary>
    ''' An empty selection counts as all widgets because the loop never clears the flag, so it also
    ''' installs the replacements. One non-widget among several widgets leaves the slots unchanged.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim AllSelectionsAreWidgets As Boolean = True
        '  check, if only widgets are selected
        Dim sWidget As WidgetBase
        For Each c As Component In ss.GetSelectedComponents
            sWidget = TryCast(c, WidgetBase)
            If sWidget Is Nothing Then
                AllSelectionsAreWidgets = False
            End If
        Next
        ' if so
        If AllSelectionsAreWidgets Then
            OnSelectionChanged()
        End If
    End Sub

    ''' <summary>
    ''' Looks at the selection that is about to be replaced. When its primary item is missing or not
    ''' a widget, the host's commands are restored.
    ''' </summary>
    Private Sub OnSelectionChanging(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedComponent As Component = TryCast(ss.PrimarySelection, Component)
        If selectedComponent IsNot Nothing Then
            If Not TypeOf selectedComponent Is WidgetBase Then
                OnDisableMenuItems()
            End If
        Else
            OnDisableMenuItems()
        End If
    End Sub

    ''' <summary>
    ''' Disposes _ COMPLETELY _ ourselves and removes the service from the DesignerHost
    ''' </summary>
    Private Sub MenuCommandSet_Dispose()
        ' Afterwards the command lists are Nothing, and this instance cannot swap commands again.
        If commandList IsNot Nothing Then
            commandList.Clear()
            commandList = Nothing
        End If
        If disabledVerbList IsNot Nothing Then
            disabledVerbList.Clear()
            disabledVerbList = Nothing
        End If

        If ss IsNot Nothing Then
            ' RemoveHandler with AddressOf resolves to the same overloads chosen in the
            ' constructor: the (sender, e) forms of OnSelectionChanged and OnComponentRemoved.
            RemoveHandler ss.SelectionChanged, AddressOf OnSelectionChanged
            RemoveHandler ss.SelectionChanging, AddressOf OnSelectionChanging
        End If

        ' unhook our events
        If sc IsNot Nothing Then
            RemoveHandler sc.ComponentRemoved, AddressOf OnComponentRemoved
            RemoveHandler sc.ComponentRemoving, AddressOf OnComponentRemoving
            RemoveHandler sc.ComponentAdded, AddressOf OnComponentAdded
        End If

        MC = Nothing
    End Sub

End Class
