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
Public Class DalletroStatusBarDesigner
    Inherits HostSurfaceBaseDesigner

    ''' <summary>
    ''' This function does nothing.
    ''' </summary>
    ''' <param name="oPt">Point</param>
    Protected Overrides Sub DrawReversibleSelection(ByVal oPt As System.Drawing.Point)
    End Sub

    ''' <summary>
    ''' The function will create the status bar object once the designer gets instanciated.
    ''' </summary>
    Protected Overrides Sub CreateRootConteneur()
        Dim oTransaction As System.ComponentModel.Design.DesignerTransaction
        ' Creating the status bar and changing the host property are grouped in one transaction,
        ' so undo treats them as one step. A failure cancels both.
        oTransaction = oDesignerHost.CreateTransaction(StringDecryptor.GetString(262911782))
        Try
            Dim oNewStatusBar As Widgets.StatusBar = _
                 CType(oDesignerHost.CreateComponent(GetType(Widgets.StatusBar)), Widgets.StatusBar)
            ' The host property change is announced before and after MainContainer is replaced, so
            ' designer change listeners see it.
            RaiseComponentChanging(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)))
            oNewStatusBar.HostSurface = oHostSurface
            oNewStatusBar.Location = New System.Drawing.Point(0, 0)
            ' The status bar covers the whole host client area.
            oNewStatusBar.Size = oHostSurface.ClientRectangle.Size
            oHostSurface.MainContainer = oNewStatusBar
            RaiseComponentChanged(TypeDescriptor.GetProperties(oHostSurface).Item(StringDecryptor.GetString(262911807)), Nothing, Nothing)
            ' Its designer runs its new-component setup only once the status bar is the host's
            ' root.
            CType(oDesignerHost.GetDesigner(oNewStatusBar), System.ComponentModel.Design.ComponentDesigner).InitializeNewComponent(Nothing)
            oTransaction.Commit()
        Catch ex As Exception
            ' Errors are reported to the user, not rethrown, and the transaction is cancelled.
            Dim oUISVC As System.Windows.Forms.Design.IUIService = CType(GetService(GetType(System.Windows.Forms.Design.IUIService)), System.Windows.Forms.Design.IUIService)
            oUISVC.ShowMessage(ex.ToString)
            oTransaction.Cancel()
        End Try
    End Sub

End Class
End Namespace
