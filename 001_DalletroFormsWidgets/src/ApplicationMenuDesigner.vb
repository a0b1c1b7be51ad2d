' Designer for an application menu popup. It accepts only application menu items as children and
' places the popup slightly below and left of its anchor. When the component is first created, it
' adds two buttons to the menu inside one designer transaction. Each button is created through the
' designer host, added to the menu, and then assigned to the menu's option or exit slot.
' Changing/changed notifications are raised around every edit so the designer's change tracking
' records them.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports Dalletro.Forms.Widgets.Design

Friend NotInheritable Class ApplicationMenuDesigner
    Inherits PopupDesigner

    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {GetType(ApplicationMenuItem)}
        End Get
    End Property

    Protected Overrides Function GetPopupLocation() As Point

        Dim p As Point = Me.GetPopupAnchor()
        ' Moves the point 24 pixels down and 4 pixels left of the anchor, so an anchor of (100,
        ' 50) gives (96, 74).
        p.Y += 24
        p.X -= 4

        Return p
    End Function

    Public Overrides Sub InitializeNewComponent(ByVal defaultValues As System.Collections.IDictionary)
        MyBase.InitializeNewComponent(defaultValues)

        Dim m As ApplicationMenu = DirectCast(Me.oWidget, ApplicationMenu)
        ' All four edits share this transaction, which is named by a stored string. It is
        ' committed only after both buttons are in place; any exception is shown in a message box
        ' and the transaction is cancelled.
        Dim transaction As DesignerTransaction = Me.oDesignerHost.CreateTransaction(StringDecryptor.GetString(262913962))
        Try
            Dim optionButton As Button = CType(Me.oDesignerHost.CreateComponent(GetType(Button)), Button)
            Me.RaiseComponentChanging(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913976)))
            optionButton.Text = StringDecryptor.GetString(262913931)
            m.Add(optionButton)
            Me.RaiseComponentChanged(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913976)), Nothing, Nothing)
            ' The option slot is assigned after Add, so the button is already a child of the menu
            ' when it is set.
            Me.RaiseComponentChanging(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913941)))
            m.OptionButton = optionButton
            Me.RaiseComponentChanged(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913941)), Nothing, Nothing)

            Dim exitButton As Button = CType(Me.oDesignerHost.CreateComponent(GetType(Button)), Button)
            Me.RaiseComponentChanging(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913976)))
            exitButton.Text = StringDecryptor.GetString(262914024)
            m.Add(exitButton)
            Me.RaiseComponentChanged(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262913976)), Nothing, Nothing)
            Me.RaiseComponentChanging(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262914039)))
            m.ExitButton = exitButton
            Me.RaiseComponentChanged(TypeDescriptor.GetProperties(m)(StringDecryptor.GetString(262914039)), Nothing, Nothing)

            transaction.Commit()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            transaction.Cancel()
        End Try
    End Sub

    ''' <summary>
    ''' The empty override replaces the base drag handling, so a drag started on this menu does
    ''' nothing.
    ''' </summary>
    Protected Overrides Sub InitiateDrag(ByVal pt As System.Drawing.Point)

    End Sub
End Class
