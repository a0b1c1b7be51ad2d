' Design-time designers for widget types, each adjusting the shared container designer: which
' child types are offered, whether the widget may parent others, whether it can be dragged, moved
' or deleted, and where its layout surface lies. The ribbon designer builds a complete default
' ribbon inside one designer transaction when a ribbon is first created. It creates each part
' through the designer host and wraps each property change in changing/changed notifications so
' the host's change tracking records it. It also intercepts mouse-downs on the ribbon's tab bar to
' switch tab pages or add a new page.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports System.Reflection
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Design

#Region "Utility widget designers"

''' <summary>
''' Offers no child types and refuses every component as a child, so a widget using it holds nothing
''' at design time.
''' </summary>
Friend NotInheritable Class LeafWidgetDesigner
    Inherits ContainerWidgetDesigner
    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {}
        End Get
    End Property

    Public Overrides Function CanParentWidget(ByVal component As System.ComponentModel.Component) As Boolean
        Return False
    End Function

End Class

Friend NotInheritable Class MoveableWidgetDesigner
    Inherits ContainerWidgetDesigner
    Public Overrides Sub Initialize(component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        ' Replaces the rules set during base initialisation with Moveable alone, dropping any
        ' sizing flags.
        oSelectionRules = SelectionRules.Moveable
    End Sub
    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {}
        End Get
    End Property
End Class

''' <summary>
''' Tab pages get no selection rules and never start a drag. They cannot be deleted while they sit
''' inside a TabControl or a Ribbon.
''' </summary>
Friend NotInheritable Class TabPageDesigner
    Inherits ContainerWidgetDesigner
    Public Overrides Sub Initialize(component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        oSelectionRules = SelectionRules.None
    End Sub
    ''' <summary>
    ''' Each call goes through AddWidget with the TabPage type and casts the result. The cast throws
    ''' if AddWidget returns some other non-null type.
    ''' </summary>
    Public Function GetTabPage() As Dalletro.Forms.Widgets.Widgets.TabPage
        Return CType(AddWidget(GetType(Dalletro.Forms.Widgets.Widgets.TabPage)), Dalletro.Forms.Widgets.Widgets.TabPage)
    End Function

    ''' <summary>
    ''' Left empty so that a mouse-down on a tab page never starts dragging it.
    ''' </summary>
    Protected Overrides Sub InitiateDrag(ByVal clickLocation As System.Drawing.Point)
    End Sub

    ''' <summary>
    ''' A page with no parent, or with any parent other than a TabControl or Ribbon, is deletable.
    ''' </summary>
    Protected Friend Overrides Function IsDeletable() As Boolean
        If oWidget.ParentContainer IsNot Nothing Then
            If TypeOf oWidget.ParentContainer Is Dalletro.Forms.Widgets.Widgets.TabControl OrElse TypeOf oWidget.ParentContainer Is Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon Then
                Return False
            End If
        End If

        Return True
    End Function
End Class

Friend NotInheritable Class DockPanelDesigner
    Inherits ContainerWidgetDesigner
    ''' <summary>
    ''' Asks the panel's DockLayout for the rectangle left after layout. It passes the padding-free
    ''' bounds translated relative to the widget's own Bounds. Example: Bounds at (10,20) and
    ''' padding-free bounds (14,24,80,60) give (4,4,80,60). oWidget must be a Panel, or DirectCast
    ''' throws.
    ''' </summary>
    Protected Friend Overrides Function GetSurfaceBounds() As Rectangle

        Dim dockPanel As Dalletro.Forms.Widgets.Widgets.Panel = DirectCast(oWidget, Dalletro.Forms.Widgets.Widgets.Panel)

        Dim layoutEngine As Dalletro.Forms.Widgets.Layout.DockLayout = dockPanel.LayoutEngine

        Dim rectangleWithoutPadding As Rectangle = oWidget.BoundsWithoutPadding

        Return layoutEngine.GetRectAfterLayout(CType(oWidget, ContainerBase), New Rectangle(rectangleWithoutPadding.Left - oWidget.Bounds.Left, rectangleWithoutPadding.Top - oWidget.Bounds.Top, rectangleWithoutPadding.Width, rectangleWithoutPadding.Height))
    End Function
End Class

Friend NotInheritable Class ToolBarDesigner
    Inherits StackLayoutDesigner
    Protected Overrides Sub InitiateDrag(ByVal clickLocation As System.Drawing.Point)
        'never drag toolbars
    End Sub
    ''' <summary>
    ''' Only toolbar buttons and toolbar separators are offered as children.
    ''' </summary>
    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {GetType(Dalletro.Forms.Widgets.Widgets.ToolBarButton), GetType(ToolBarSeparator)}
        End Get
    End Property
End Class

''' <summary>
''' A ribbon proposes no child types and refuses dropped components. Its parts come from
''' InitializeNewComponent instead.
''' </summary>
Friend NotInheritable Class RibbonDesigner
    Inherits ContainerWidgetDesigner
    ''' <summary>
    ''' Recomputed on each OnMouseDown that finds a tab bar. Holds the strip of the tab bar to the
    ''' right of the last tab button.
    ''' </summary>
    Private _TabBarRectangle As Rectangle
    Public Overrides Function CanParentWidget(ByVal component As System.ComponentModel.Component) As Boolean
        Return False
    End Function
    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {}
        End Get
    End Property
    ''' <summary>
    ''' In order, the page switcher, application button, QAT, QAT options button, tab bar and help
    ''' button are each added to the ribbon's Panes and then assigned to the matching ribbon
    ''' property. After that come the options popup, the two default pages and the application menu.
    ''' </summary>
    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As System.Collections.IDictionary)
        MyBase.InitializeNewComponent(defaultValues)
        Dim ribbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon = CType(oWidget, Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)

        ' One transaction groups every creation and property change below, so the whole drop is
        ' committed or cancelled as a unit. Any exception shows its text and cancels, discarding
        ' everything created so far.
        Dim transaction As DesignerTransaction = oDesignerHost.CreateTransaction("Drop")
        Try

            'Drop the page switcher
            Dim pageSwitcher As RibbonPageSwitcher = CType(oDesignerHost.CreateComponent(GetType(RibbonPageSwitcher)), RibbonPageSwitcher)
            ' Adding to Panes and setting the named property are notified separately. For a name
            ' the ribbon lacks, TypeDescriptor yields Nothing, and the notification then names no
            ' member.
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ribbon.Add(pageSwitcher)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("PageSwitcher"))
            ribbon.PageSwitcher = pageSwitcher
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("PageSwitcher"), Nothing, Nothing)

            'Drop application menu button
            Dim appButton As ApplicationButton = CType(oDesignerHost.CreateComponent(GetType(ApplicationButton)), ApplicationButton)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ribbon.Add(appButton)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("AppButton"))
            ribbon.AppButton = appButton
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("AppButton"), Nothing, Nothing)

            'Drop QAT
            Dim quickAccessToolbar As Dalletro.Forms.Widgets.Widgets.Ribbon.QAT = CType(oDesignerHost.CreateComponent(GetType(Dalletro.Forms.Widgets.Widgets.Ribbon.QAT)), Dalletro.Forms.Widgets.Widgets.Ribbon.QAT)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ribbon.Add(quickAccessToolbar)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Qat"))
            ribbon.Qat = quickAccessToolbar
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Qat"), Nothing, Nothing)

            'Drop qat options
            Dim optionsButton As QATOptionsButton = CType(oDesignerHost.CreateComponent(GetType(QATOptionsButton)), QATOptionsButton)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ' The button type is set before the button joins the ribbon.
            optionsButton.ButtonType = GlyphButtonType.QatOptions
            ribbon.Add(optionsButton)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("QatOptionButton"))
            ribbon.QatOptionButton = optionsButton
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("QatOptionButton"), Nothing, Nothing)

            'Drop a tab bar
            Dim tabBar As RibbonTabBar = CType(oDesignerHost.CreateComponent(GetType(RibbonTabBar)), RibbonTabBar)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ribbon.Add(tabBar)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("TabBar"))
            ribbon.TabBar = tabBar
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("TabBar"), Nothing, Nothing)

            'Drop a help button
            Dim helpButton As Dalletro.Forms.Widgets.Widgets.ToolBarButton = CType(oDesignerHost.CreateComponent(GetType(Dalletro.Forms.Widgets.Widgets.ToolBarButton)), Dalletro.Forms.Widgets.Widgets.ToolBarButton)
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("Panes"))
            ribbon.Add(helpButton)
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("Panes"), Nothing, Nothing)
            RaiseComponentChanging(TypeDescriptor.GetProperties(helpButton)("Image"))
            ' The image comes from a resource embedded in the Ribbon type's assembly. If that
            ' resource name is absent, GetManifestResourceStream returns Nothing, Image.FromStream
            ' throws, and the whole drop is cancelled in the Catch.
            helpButton.Image = CType(Image.FromStream(GetType(Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.Design.Resources.help.gif")), Bitmap)
            RaiseComponentChanged(TypeDescriptor.GetProperties(helpButton)("Image"), Nothing, Nothing)
            helpButton.ImageAlign = ContentAlignment.MiddleCenter
            RaiseComponentChanging(TypeDescriptor.GetProperties(ribbon)("HelpButton"))
            ribbon.HelpButton = helpButton
            RaiseComponentChanged(TypeDescriptor.GetProperties(ribbon)("HelpButton"), Nothing, Nothing)


            'Drop a popup menu for the optionsButton 
            'that contains a ribbon menu item for minimizing the ribbon
            Dim optionsButtonPopup As Popup = CType(oDesignerHost.CreateComponent(GetType(Popup)), Popup)
            RaiseComponentChanging(TypeDescriptor.GetProperties(optionsButton)("Popup"))
            optionsButton.Popup = optionsButtonPopup
            RaiseComponentChanged(TypeDescriptor.GetProperties(optionsButton)("Popup"), Nothing, Nothing)

            Dim heading As MenuHeading = CType(oDesignerHost.CreateComponent(GetType(MenuHeading)), MenuHeading)
            heading.Text = "Qat Options"

            Dim showBelow As RibbonActionMenuItem = CType(oDesignerHost.CreateComponent(GetType(RibbonActionMenuItem)), RibbonActionMenuItem)
            showBelow.Text = "Show Below The Ribbon"
            showBelow.Action = RibbonMenuItemAction.ShowBelow
            ' Each action item is given the ribbon it acts on.
            showBelow.Ribbon = ribbon

            Dim sep As MenuSeparator = CType(oDesignerHost.CreateComponent(GetType(MenuSeparator)), MenuSeparator)
            Dim minimizeButton As RibbonActionMenuItem = CType(oDesignerHost.CreateComponent(GetType(RibbonActionMenuItem)), RibbonActionMenuItem)
            minimizeButton.Action = RibbonMenuItemAction.MinimizeRibbon
            minimizeButton.Ribbon = ribbon
            minimizeButton.Text = "Minimize The Ribbon"
            RaiseComponentChanging(TypeDescriptor.GetProperties(optionsButtonPopup)("Panes"))
            optionsButtonPopup.Add(heading)
            optionsButtonPopup.Add(showBelow)
            optionsButtonPopup.Add(sep)
            optionsButtonPopup.Add(minimizeButton)
            RaiseComponentChanged(TypeDescriptor.GetProperties(optionsButtonPopup)("Panes"), Nothing, Nothing)

            'Drop the default tab pages
            Dim groupContainer As RibbonGroupContainer

            ' groupContainer is reused for two pages, Home and then View. Both are added to the
            ' page switcher, not to the ribbon.
            groupContainer = CType(oDesignerHost.CreateComponent(GetType(RibbonGroupContainer)), RibbonGroupContainer)
            RaiseComponentChanging(TypeDescriptor.GetProperties(pageSwitcher)("Panes"))
            groupContainer.Text = "Home"
            pageSwitcher.Add(groupContainer)
            RaiseComponentChanged(TypeDescriptor.GetProperties(pageSwitcher)("Panes"), Nothing, Nothing)


            groupContainer = CType(oDesignerHost.CreateComponent(GetType(RibbonGroupContainer)), RibbonGroupContainer)
            RaiseComponentChanging(TypeDescriptor.GetProperties(pageSwitcher)("Panes"))
            groupContainer.Text = "View"
            pageSwitcher.Add(groupContainer)
            RaiseComponentChanged(TypeDescriptor.GetProperties(pageSwitcher)("Panes"), Nothing, Nothing)

            Dim appMenu As ApplicationMenu = CType(oDesignerHost.CreateComponent(GetType(ApplicationMenu)), ApplicationMenu)
            RaiseComponentChanging(TypeDescriptor.GetProperties(appButton)("ApplicationMenu"))
            appButton.ApplicationMenu = appMenu
            RaiseComponentChanged(TypeDescriptor.GetProperties(appButton)("ApplicationMenu"), Nothing, Nothing)
            ' The application menu's own designer initialises it with no default values, so
            ' whatever that designer sets up happens inside this same transaction.
            CType(oDesignerHost.GetDesigner(appMenu), ComponentDesigner).InitializeNewComponent(Nothing)

            ' Lays out the ribbon once every part is in place, before the commit.
            ribbon.Layout()
            transaction.Commit()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            transaction.Cancel()
        End Try

    End Sub

    ''' <summary>
    ''' Without a tab bar the click is swallowed entirely, and even the base handling is skipped. A
    ''' click outside the tab bar goes to the base. Inside the bar, a click on a TabButton that has
    ''' a TabPage activates that page instead of selecting anything. A click on the bare bar goes to
    ''' the base.
    ''' </summary>
    Protected Friend Overrides Sub OnMouseDown(ByVal mouseLocation As System.Drawing.Point)
        Dim ribbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon = CType(oWidget, Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
        If ribbon.TabBar IsNot Nothing Then
            ' The empty strip of the tab bar right of the last tab, in ribbon coordinates.
            Me._TabBarRectangle = New Rectangle(getTabBarRight(), ribbon.TabBar.Bounds.Top, ribbon.TabBar.Bounds.Right - getTabBarRight(), ribbon.TabBar.Bounds.Height)
            If (ribbon.TabBar.BoundsInSurface.Contains(mouseLocation)) Then
                Dim ptScreen As Point = mouseLocation
                ptScreen.Offset(ribbon.BoundsInSurface.Location)

                'add option button for the QAT if that option button
                'was clicked.
                If Me._TabBarRectangle.Contains(ptScreen) Then
                    OnAddOptionsButtonClick()
                End If

                'pass all messages to the ribbon's child toolbar 
                Dim widgetAtPoint As WidgetBase = ribbon.TabBar.GetWidgetAtInclude(mouseLocation.X, mouseLocation.Y)
                If widgetAtPoint IsNot ribbon.TabBar Then
                    Dim clickedButton As TabButton = TryCast(widgetAtPoint, TabButton)
                    ' A TabButton without a TabPage is ignored, so that click reaches neither a
                    ' page nor the base.
                    If clickedButton IsNot Nothing Then
                        If clickedButton.TabPage IsNot Nothing Then
                            clickedButton.TabPage.Activate()
                            clickedButton.Invalidate()
                        End If
                    End If
                Else
                    MyBase.OnMouseDown(mouseLocation)
                End If

            Else
                MyBase.OnMouseDown(mouseLocation)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the last tab button's right edge shifted by the bar's Left. With no tab buttons it
    ''' returns the bar's own Left, and with no ribbon or tab bar it returns 0.
    ''' </summary>
    Private Function getTabBarRight() As Integer
        Dim ribbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon = CType(oWidget, Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
        If ribbon IsNot Nothing AndAlso ribbon.TabBar IsNot Nothing Then
            If ribbon.TabBar.GetTabButtons().Length > 0 Then
                Return ribbon.TabBar.GetTabButtons()(ribbon.TabBar.GetTabButtons().Length - 1).Bounds.Right + ribbon.TabBar.Bounds.Left
            Else
                Return ribbon.TabBar.Bounds.Left
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Adds a page titled Customize Quick Access Toolbar to the page switcher in its own
    ''' transaction and makes it the selected component. Nothing happens without a ribbon or page
    ''' switcher.
    ''' </summary>
    Private Sub OnAddOptionsButtonClick()
        Dim ribbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon = CType(oWidget, Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
        If ribbon IsNot Nothing Then
            Dim pageSwitcher As RibbonPageSwitcher = ribbon.PageSwitcher
            If pageSwitcher IsNot Nothing Then

                Dim transaction As DesignerTransaction = oDesignerHost.CreateTransaction("QAT Options")
                Dim groupContainer As RibbonGroupContainer

                groupContainer = CType(oDesignerHost.CreateComponent(GetType(RibbonGroupContainer)), RibbonGroupContainer)
                RaiseComponentChanging(TypeDescriptor.GetProperties(pageSwitcher)("Panes"))
                pageSwitcher.Add(groupContainer)
                ' The text is set after Add but still inside the changing/changed pair, so the
                ' change record includes it.
                groupContainer.Text = "Customize Quick Access Toolbar"
                RaiseComponentChanged(TypeDescriptor.GetProperties(pageSwitcher)("Panes"), Nothing, Nothing)

                oSelectionService.SetSelectedComponents(New Object() {groupContainer})
                transaction.Commit()
            End If
        End If
    End Sub
End Class

#End Region
