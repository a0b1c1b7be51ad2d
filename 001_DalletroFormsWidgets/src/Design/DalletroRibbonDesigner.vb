Imports System.ComponentModel

Namespace Design
''' <summary>
''' The control designer class. It derives from the widget designer but overrides only
''' the functions we need for this particular widget.
''' </summary>
''' <remarks>
''' If any additional funcitonality is required or the widget behavior is different
''' from the base we are overriding, simply create another class derived from the
''' WidgetBaseDesigner.
''' </remarks>
Public Class DalletroRibbonDesigner
    Inherits HostSurfaceBaseDesigner

    ''' <summary>
    ''' This function does nothing.
    ''' </summary>
    ''' <param name="oPt">Point</param>
    Protected Overrides Sub DrawReversibleSelection(ByVal oPt As System.Drawing.Point)
    End Sub

    ''' <summary>
    ''' The function will create the ribbon object once the designer gets instanciated.
    ''' </summary>
    Protected Overrides Sub CreateRootConteneur()
        Dim oTransaction As System.ComponentModel.Design.DesignerTransaction
        ' The new ribbon and the host property change form one undo unit. Cancel in the handler
        ' rolls both back.
        oTransaction = oDesignerHost.CreateTransaction(StringDecryptor.GetString(262911782))
        Try
            Dim oNewRibbon As Widgets.Ribbon.Ribbon = _
                 CType(oDesignerHost.CreateComponent(GetType(Widgets.Ribbon.Ribbon)), Widgets.Ribbon.Ribbon)
            ' The changing/changed pair around the MainContainer assignment lets change listeners
            ' in the designer host record the new root.
            RaiseComponentChanging(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)))
            oNewRibbon.HostSurface = oHostSurface
            oNewRibbon.Location = New System.Drawing.Point(0, 0)
            ' The ribbon fills the host client area from its origin.
            oNewRibbon.Size = oHostSurface.ClientRectangle.Size
            oHostSurface.MainContainer = oNewRibbon
            RaiseComponentChanged(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)), Nothing, Nothing)
            ' The ribbon's own designer is initialized only after the ribbon is attached to the
            ' host surface. Nothing passes no default values.
            CType(oDesignerHost.GetDesigner(oNewRibbon), System.ComponentModel.Design.ComponentDesigner).InitializeNewComponent(Nothing)
            oTransaction.Commit()
        Catch ex As Exception
            ' Any failure is shown through the designer UI service, and the whole creation is
            ' cancelled.
            Dim oUISVC As System.Windows.Forms.Design.IUIService = CType(GetService(GetType(System.Windows.Forms.Design.IUIService)), System.Windows.Forms.Design.IUIService)
            oUISVC.ShowMessage(ex.ToString)
            oTransaction.Cancel()
        End Try
    End Sub
End Class
End Namespace
