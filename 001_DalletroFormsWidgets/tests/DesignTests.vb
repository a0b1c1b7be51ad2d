Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports Dalletro.Forms.Widgets.Design
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

''' <summary>
''' Design time under Mono's DesignSurface: the widgets are created through its designer host, which
''' attaches the library's designers. Mono's System.Design has no Behavior, so every widget
''' designer's Initialize throws at its last step (New WidgetResizeBehavior), after its services,
''' handlers and verbs are set; the host has already added the component. Host-surface designers are
''' not created here: their Initialize and Dispose read ControlDesigner.BehaviorService, which Mono
''' throws from, and an undisposable designer ends the process when it is finalized.
''' </summary>
Public Class DesignTests
    Implements IDisposable

    ''' <summary>
    ''' Each host made by NewHost is kept here so that Dispose can reach its open transactions.
    ''' Hosts are never removed, so every host lives until this instance is disposed.
    ''' </summary>
    Private ReadOnly colHosts As New List(Of IDesignerHost)

    ''' <summary>
    ''' A designer action that Mono stops midway leaves its transaction open on the host. Each is
    ''' cancelled here, innermost first, so that no finalizer later cancels them out of order.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oHost As IDesignerHost In colHosts
            ' IDesignerHost offers no way to list open transactions, so the host's private
            ' _transactions field is read by reflection. This relies on that field existing and
            ' holding a Stack; if it does not, this line throws.
            Dim oStack = CType(CObj(oHost).GetType().GetField("_transactions", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oHost), Stack)
            ' The bound is read once at the start. Each pass cancels whatever is on top, so the
            ' loop relies on Cancel taking that transaction off the stack and leaving the next one
            ' on top.
            For i As Integer = 1 To oStack.Count
                CType(oStack.Peek(), DesignerTransaction).Cancel()
            Next
        Next
    End Sub

    Private Function NewHost() As IDesignerHost
        Dim oSurface As New DesignSurface()
        ' The menu command service is registered before the load so that designers created later
        ' find it, and so that the verb test can list and invoke verbs through
        ' IMenuCommandService.
        CType(oSurface.GetService(GetType(IServiceContainer)), IServiceContainer).AddService(GetType(IMenuCommandService), New MenuCommandService(oSurface))
        ' The root component is a plain Windows Forms Form, so the widgets created afterwards join
        ' a container whose root designer is Mono's own.
        oSurface.BeginLoad(GetType(Windows.Forms.Form))
        ' The host is recorded before it is returned, so Dispose still cancels its transactions
        ' when a test fails partway through.
        colHosts.Add(CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost))
        Return colHosts.Last()
    End Function

    Private Function Create(Of T As IComponent)(ByVal oHost As IDesignerHost) As T
        ' Assert.Throws also fails the test if creation does not throw, which checks that each
        ' widget designer stops at the same step. The component is already in the container, so it
        ' is read back from there.
        Assert.Throws(Of NotImplementedException)(Function() oHost.CreateComponent(GetType(T)))
        ' Last takes the most recently added component of type T. This is how the two
        ' PageSwitchers in DesignerRestrictions each get their own instance.
        Return oHost.Container.Components.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Selects as a click does. The selection is made, then Mono's UISelectionService, first to hear
    ''' of it, casts each selected component to Control and throws for a widget, so the designers'
    ''' own selection handlers after it are not reached.
    ''' </summary>
    Private Sub SelectUnderMono(ByVal oHost As IDesignerHost, ByVal oWidget As WidgetBase)
        Assert.Throws(Of InvalidCastException)(Sub() CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents(New Object() {oWidget}))
    End Sub

    Private Function Designer(ByVal oHost As IDesignerHost, ByVal oWidget As WidgetBase) As WidgetBaseDesigner
        ' The designer exists and is returned even though its Initialize threw.
        Return CType(oHost.GetDesigner(oWidget), WidgetBaseDesigner)
    End Function

    <Fact>
    Public Sub SelectParentVerbThroughMenuCommandService()
        Dim oHost = NewHost()
        ' Both widgets start as siblings under the root, and the button is then moved into the
        ' panel.
        Dim oPanel = Create(Of Panel)(oHost), oButton = Create(Of Button)(oHost)
        oPanel.Children.Add(oButton)
        SelectUnderMono(oHost, oButton)
        Dim oMenu = CType(oHost.GetService(GetType(IMenuCommandService)), IMenuCommandService)
        ' The verb is found by its display text, so changing that text makes First throw here.
        Dim oVerb = oMenu.Verbs.Cast(Of DesignerVerb)().First(Function(v) v.Text = "Select the parent container of this widget")
        ' The verb changes the selection to the panel, and Mono's selection UI then throws as it
        ' does in SelectUnderMono. The throw is therefore expected, and the resulting selection is
        ' checked afterwards.
        Assert.Throws(Of InvalidCastException)(Sub() oMenu.GlobalInvoke(oVerb.CommandID))
        Assert.Same(oPanel, CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection)
    End Sub

    <Fact>
    Public Sub StackLayoutDropReordersChildren()
        Dim oHost = NewHost()
        Dim oStack = Create(Of StackLayoutContainer)(oHost)
        Dim oA = Create(Of Label)(oHost), oB = Create(Of Label)(oHost), oC = Create(Of Label)(oHost)
        oStack.Children.AddRange(New WidgetBase() {oA, oB, oC})
        Dim colChanged As New List(Of String)
        ' The name of each changed member is recorded, so the test can check that the drop reports
        ' exactly one change.
        AddHandler CType(oHost.GetService(GetType(IComponentChangeService)), IComponentChangeService).ComponentChanged, Sub(s, e) colChanged.Add(e.Member.Name)
        ' Only oA is dragged, and both points are left empty; with these inputs the expected
        ' result is that oA ends up after oB and oC.
        Dim oData As New WidgetDataObject(New List(Of WidgetBase) From {oA}, oA, Nothing, Point.Empty, Point.Empty)
        ' The drop selects the moved widget last, where Mono's selection UI throws.
        Assert.Throws(Of InvalidCastException)(Sub() Designer(oHost, oStack).OnDragDrop(New Windows.Forms.DragEventArgs(oData, 0, 0, 0, Windows.Forms.DragDropEffects.Move, Windows.Forms.DragDropEffects.Move)))
        ' Worked case: the order starts as A, B, C, and dropping A gives B, C, A.
        Assert.Equal(New WidgetBase() {oB, oC, oA}, oStack.Children.Cast(Of WidgetBase)().ToArray())
        ' One ComponentChanged for Children is expected, even though all three positions shift.
        Assert.Equal({"Children"}, colChanged)
        Assert.Same(oA, CType(oHost.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection)
    End Sub

    <Fact>
    Public Sub SelectedWidgetGetsDottedOutline()
        Dim oHost = NewHost()
        Dim oLabel = Create(Of Label)(oHost)
        ' AutoSize is off so that SetBounds keeps the label at 40 by 20 at (10,10). Pixel (10,10)
        ' is then its top-left corner.
        oLabel.AutoSize = False
        oLabel.SetBounds(10, 10, 40, 20, Windows.Forms.BoundsSpecified.All)
        ' Each call paints onto a fresh white 60 by 40 bitmap by calling OnPaint directly, with no
        ' window involved, and samples the label's corner.
        Dim PaintedCorner = Function() As Color
                                Using oBitmap As New Bitmap(60, 40), g = Graphics.FromImage(oBitmap)
                                    g.Clear(Color.White)
                                    oLabel.OnPaint(New PaintWidgetArgs(g, New Rectangle(0, 0, 60, 40), New Rendering.Trendy()))
                                    Return oBitmap.GetPixel(10, 10)
                                End Using
                            End Function
        ' Before selection the corner is not black; after SelectUnderMono it is, which shows the
        ' outline is drawn from the selection state alone.
        Assert.NotEqual(Color.Black.ToArgb(), PaintedCorner().ToArgb())
        SelectUnderMono(oHost, oLabel)
        Assert.Equal(Color.Black.ToArgb(), PaintedCorner().ToArgb())
    End Sub

    <Fact>
    Public Sub TooltipEditorReturnsEditedItem()
        Dim oItem As New SuperToolTipItem("Save", "Saves the file", Nothing, Nothing)
        ' The editor is resolved through TypeDescriptor, the same way a property grid finds it.
        Dim oEditor = CType(TypeDescriptor.GetEditor(oItem, GetType(UITypeEditor)), UITypeEditor)
        Assert.Equal(UITypeEditorEditStyle.Modal, oEditor.GetEditStyle(Nothing))
        ' The user ticks "has tip" on an empty property and presses OK, then unticks it on an item.
        Dim EditAs = Function(oValue As Object, bHasTip As Boolean) As Object
                         ' EditValue shows the form modally and blocks. The timer ticks inside
                         ' that modal loop, finds the form, sets the check box and presses OK, and
                         ' ticks that come before the form opens simply return.
                         Dim oTimer As New Windows.Forms.Timer() With {.Interval = 100}
                         AddHandler oTimer.Tick, Sub()
                                                     Dim oForm = Windows.Forms.Application.OpenForms.OfType(Of TooltipEditorForm)().FirstOrDefault()
                                                     If oForm Is Nothing Then Return
                                                     ' The timer is stopped first so that a later tick
                                                     ' cannot click OK on the next edit's form.
                                                     oTimer.Stop()
                                                     oForm.CheckBox_HasTip.Checked = bHasTip
                                                     oForm.Button_Ok.PerformClick()
                                                 End Sub
                         oTimer.Start()
                         Return oEditor.EditValue(Nothing, Nothing, oValue)
                     End Function
        ' Three cases: ticking on Nothing creates a new item, ticking on an existing item returns
        ' that same item, and unticking returns Nothing.
        Assert.IsType(Of SuperToolTipItem)(EditAs(Nothing, True))
        Assert.Same(oItem, EditAs(oItem, True))
        Assert.Null(EditAs(oItem, False))
    End Sub

    <Fact>
    Public Sub ConverterWritesTextAndConstructorCall()
        Dim oItem As New SuperToolTipItem("Save", "Saves the file", "Press F1", Nothing)
        Dim oConverter = TypeDescriptor.GetConverter(oItem)
        ' The text form joins the title and description with "; " and leaves out the footer.
        Assert.Equal("Save; Saves the file", oConverter.ConvertTo(oItem, GetType(String)))
        ' Invoking the InstanceDescriptor runs the constructor call that code serialization would
        ' write, so the copy shows what a saved form rebuilds.
        Dim oCopy = CType(CType(oConverter.ConvertTo(oItem, GetType(InstanceDescriptor)), InstanceDescriptor).Invoke(), SuperToolTipItem)
        Assert.Equal({"Save", "Saves the file", "Press F1"}, {oCopy.Title, oCopy.Description, oCopy.FooterText})
        ' ShowFooter is not passed in, yet it comes back true on the rebuilt item.
        Assert.True(CBool(oCopy.ShowFooter))
    End Sub

    ''' <summary>
    ''' The gallery editor's own choices, reached as the collection editor form reaches them.
    ''' </summary>
    Private Class GalleryEditorProbe
        Inherits GalleryItemsCollectionEditor

        Public Sub New()
            ' The base editor is told that the edited collection is a WidgetCollection.
            MyBase.New(GetType(WidgetCollection))
        End Sub

        ''' <summary>
        ''' These wrappers expose the editor's protected members so that the test can call them.
        ''' </summary>
        Public Function Items(ByVal oValue As Object) As Object()
            Return GetItems(oValue)
        End Function

        Public Function OfferedItemTypes() As Type()
            Return CreateNewItemTypes()
        End Function

        Public Function CanRemove(ByVal oValue As Object) As Boolean
            Return CanRemoveInstance(oValue)
        End Function
    End Class

    <Fact>
    Public Sub GalleryItemsEditorHidesAndKeepsTheScrollBar()
        Dim oGallery As New Gallery()
        Dim oButton As New GalleryButton(), oHeading As New MenuHeading()
        oGallery.Children.AddRange(New WidgetBase() {oButton, oHeading})
        Dim oProperty = TypeDescriptor.GetProperties(oGallery)("Children")
        Assert.IsType(Of GalleryItemsCollectionEditor)(oProperty.GetEditor(GetType(UITypeEditor)))
        Dim oEditor As New GalleryEditorProbe()
        ' Children also holds the gallery's scroll bar, but GetItems returns only the button and
        ' the heading, so the editor form never lists it.
        Assert.Equal(New Object() {oButton, oHeading}, oEditor.Items(oGallery.Children))
        Assert.Equal(New Type() {GetType(GalleryButton), GetType(MenuHeading)}, oEditor.OfferedItemTypes())
        ' Single also asserts that the gallery holds exactly one scroll bar.
        Dim oBar = oGallery.Children.OfType(Of GalleryVScrollBar)().Single()
        ' The scroll bar cannot be removed, while an ordinary item can.
        Assert.False(oEditor.CanRemove(oBar))
        Assert.True(oEditor.CanRemove(oButton))
    End Sub

    <Fact>
    Public Sub DataMemberAndMultilineTextEditors()
        Dim oEditors = {TypeDescriptor.GetProperties(GetType(ListBox))("DisplayMember").GetEditor(GetType(UITypeEditor)),
                        TypeDescriptor.GetProperties(GetType(RibbonButton))("Text").GetEditor(GetType(UITypeEditor))}
        ' A missing editor is mapped to "none", so a failure names the missing entry instead of
        ' throwing on Nothing.
        Assert.Equal({"DataMemberFieldEditor", "MultilineStringEditor"}, oEditors.Select(Function(o) If(o Is Nothing, "none", o.GetType().Name)))
        Assert.Equal("DataSourceConverter", TypeDescriptor.GetProperties(GetType(ListBox))("DataSource").Converter.GetType().Name)
    End Sub

    <Fact>
    Public Sub DesignerRestrictions()
        Dim oHost = NewHost()
        Dim oPanel = Create(Of Panel)(oHost), oList = Create(Of ListBox)(oHost), oQat = Create(Of QAT)(oHost)
        Dim oTabs = Create(Of TabControl)(oHost), oPages = Create(Of PageSwitcher)(oHost), oLoosePages = Create(Of PageSwitcher)(oHost)
        Dim oMenu = Create(Of ApplicationMenu)(oHost), oItem = Create(Of ApplicationMenuItem)(oHost), oButton = Create(Of Button)(oHost)
        ' oPages sits inside a TabControl while oLoosePages stays at the root. That difference
        ' alone decides the IsDeletable results at 197 and 198.
        oTabs.Children.Add(oPages)
        oMenu.Children.Add(oItem)
        Assert.True(Designer(oHost, oPanel).CanParentWidget(oButton))
        Assert.False(Designer(oHost, oList).CanParentWidget(oButton))
        ' The QAT proposes exactly these two child types, in this order.
        Assert.Equal({GetType(ToolBarButton), GetType(ToolBarSeparator)}, Designer(oHost, oQat).ProposedChildTypes)
        Assert.False(Designer(oHost, oPages).IsDeletable())
        Assert.True(Designer(oHost, oLoosePages).IsDeletable())
        ' oItem is placed in the ApplicationMenu at 193, and as a menu child it is not deletable,
        ' unlike the free-standing button.
        Assert.False(Designer(oHost, oItem).IsDeletable())
        Assert.True(Designer(oHost, oButton).IsDeletable())
    End Sub
End Class
