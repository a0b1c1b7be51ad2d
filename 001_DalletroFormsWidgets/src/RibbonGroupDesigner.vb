' Designer for a ribbon group. It lists the widget types offered as children and refuses another
' RibbonGroup as parent. When a group is newly created on the design surface, it creates a
' ShowDialogButton, adds it to the group's children and stores it in StartDialogButton. Both steps
' run in one designer transaction, so they are committed or cancelled together.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class RibbonGroupDesigner : Inherits StackLayoutDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(ButtonGroup), GetType(RibbonComboBox), GetType(NumericUpDown), GetType(RibbonButton), _
                GetType(RibbonStackLayout), GetType(Label), GetType(RibbonGroupGallery), GetType(ToolBarSeparator)}
        End Get
    End Property

    Public Overrides Function CanParentWidget(ByVal parent As ComponentModel.Component) As Boolean
        ' A group cannot be nested in another group; every other parent is decided by the base
        ' rule.
        If TypeOf parent Is RibbonGroup Then Return False
        Return MyBase.CanParentWidget(parent)

    End Function

    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As IDictionary)

        MyBase.InitializeNewComponent(defaultValues)

        ' DirectCast throws if the designed widget is not a RibbonGroup.
        Dim group As RibbonGroup = DirectCast(oWidget, RibbonGroup)

        ' create and start the designer transaction
        Dim designerTransaction As DesignerTransaction = oDesignerHost.CreateTransaction("xxx")

        Try

            'Create the group's start popup button
            Dim showbutton As ShowDialogButton = DirectCast(oDesignerHost.CreateComponent(GetType(ShowDialogButton)), ShowDialogButton)

            ' Each property edit sits between a Changing and a Changed notification, so the
            ' designer host sees the change for undo and code serialization.
            RaiseComponentChanging(TypeDescriptor.GetProperties(group)("Children"))
            group.Add(showbutton) 'Add to collection of Items
            RaiseComponentChanged(TypeDescriptor.GetProperties(group)("Children"), Nothing, Nothing)

            ' The button is first added as a child and then referenced from StartDialogButton, so
            ' the property points to a widget that is already in the group.
            RaiseComponentChanging(TypeDescriptor.GetProperties(group)("StartDialogButton"))
            'set the button in the property
            group.StartDialogButton = showbutton
            RaiseComponentChanged(TypeDescriptor.GetProperties(group)("StartDialogButton"), Nothing, Nothing)


            designerTransaction.Commit()

        Catch ex As Exception

            'show the message
            MessageBox.Show(ex.ToString())

            ' On any failure the exception text is shown and the transaction is cancelled, which
            ' rolls back the button creation and the property edits.
            designerTransaction.Cancel()

        End Try
    End Sub


End Class
