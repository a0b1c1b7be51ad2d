' Designer for a tab control. It adds an "Add" verb, refuses any dropped data and any parent
' widget, and proposes no child types. For a newly created control it first builds a PageSwitcher
' in one transaction: it links the switcher to the control's host surface and parent, stores it in
' PageSwitcher and adds it to Children. In a second transaction it then asks the switcher's
' designer for two tab pages. Initialize must run before the other members, because it caches the
' control in _tabControl.
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets

Friend NotInheritable Class TabControlDesigner : Inherits ContainerWidgetDesigner

    ''' <summary>
    ''' Set in Initialize and read by OnAddPageVerb and InitializeNewComponent.
    ''' </summary>
    Protected _tabControl As TabControl

    Public Overrides Sub Initialize(component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        _tabControl = DirectCast(component, TabControl)

        ' Choosing "Add" from the designer's verb list runs OnAddPageVerb.
        MyBase.oVerbsCollection.Add(New DesignerVerb("Add", New EventHandler(AddressOf OnAddPageVerb)))

    End Sub

    Private Function DropDownResize() As Rectangle
        Dim rect As Rectangle = MyBase.oWidget.Bounds
        Return New Rectangle(rect.Location, New Size(18, 18))
    End Function

    ''' <summary>
    ''' False for any data object, so nothing can be dropped into the control.
    ''' </summary>
    Protected Overrides Function CanParent(data As System.Windows.Forms.IDataObject) As Boolean
        Return False
    End Function

    Public Overrides Sub PaintAdornments(g As System.Drawing.Graphics)
        MyBase.PaintAdornments(g)
    End Sub

    Public Overrides Function CanParentWidget(ByVal parent As ComponentModel.Component) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Requests a page through GetTabPage on the PageSwitcher's designer; DirectCast throws if that
    ''' designer is not a TabPageDesigner.
    ''' </summary>
    Protected Sub OnAddPageVerb(sender As Object, e As EventArgs)
        'Add Page
        Dim page As TabPage = DirectCast(MyBase.oDesignerHost.GetDesigner(_tabControl.PageSwitcher), TabPageDesigner).GetTabPage()

    End Sub
    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As IDictionary)

        MyBase.InitializeNewComponent(defaultValues)

        ' create and start the designer transaction
        Dim designerTransaction As DesignerTransaction = oDesignerHost.CreateTransaction("xxx")

        Try

            'Create the tabcontrol's page switcher
            Dim switcher As PageSwitcher = DirectCast(oDesignerHost.CreateComponent(GetType(PageSwitcher)), PageSwitcher)

            ' The switcher gets its host surface and parent before it is stored and added to
            ' Children, all within one Changing/Changed pair on PageSwitcher.
            RaiseComponentChanging(ComponentModel.TypeDescriptor.GetProperties(_tabControl)("PageSwitcher"))
            switcher.HostSurface = _tabControl.HostSurface
            switcher.ParentContainer = _tabControl
            _tabControl.PageSwitcher = switcher

            _tabControl.Children.Add(switcher)

            RaiseComponentChanged(ComponentModel.TypeDescriptor.GetProperties(_tabControl)("PageSwitcher"), Nothing, Nothing)

            designerTransaction.Commit()
        Catch ex As Exception
            ' A failure here cancels the transaction without any message.
            designerTransaction.Cancel()
        End Try

        ' Pages are requested only after the switcher step, because GetTabPage is reached through
        ' the designer of _tabControl.PageSwitcher.
        Try

            'Add two pages
            designerTransaction = oDesignerHost.CreateTransaction("add page")

            ' Two calls give a new tab control two pages.
            Call DirectCast(oDesignerHost.GetDesigner(_tabControl.PageSwitcher), TabPageDesigner).GetTabPage()
            Call DirectCast(oDesignerHost.GetDesigner(_tabControl.PageSwitcher), TabPageDesigner).GetTabPage()

            designerTransaction.Commit()
        Catch ex As Exception
            designerTransaction.Cancel()
        End Try

    End Sub

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return New Type() {}
        End Get
    End Property
End Class
