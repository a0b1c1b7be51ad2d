Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace Design

Public Class HostSurfaceDesigner
    Inherits HostSurfaceBaseDesigner

    '---------------------------------------------------------------24/12/2006---
    ' Name:      CreateRootConteneur (Override)
    ' Summary:   Creates a new GradientPanel as the maincontainer of the SurfaceContainer
    '            This method is used only when user creates a whole new HostSurface 
    ' In:        None
    ' Out:       None
    ' Note:      Override of the base method
    '----------------------------------------------------------------------------
    Protected Overrides Sub CreateRootConteneur()

        ' One transaction covers the panel creation, the MainContainer change and the panel
        ' initialization, so the designer undoes them as a single step and Cancel rolls them all
        ' back.
        Dim oTrans As System.ComponentModel.Design.DesignerTransaction = Me.oDesignerHost.CreateTransaction("Surface Initialisation")
        Try
            Dim oPanel As Dalletro.Forms.Widgets.Widgets.GradientPanel = DirectCast(Me.oDesignerHost.CreateComponent(GetType(Dalletro.Forms.Widgets.Widgets.GradientPanel)), Dalletro.Forms.Widgets.Widgets.GradientPanel)

            ' Notify the property grid that MainContainer is changing
            Me.RaiseComponentChanging(TypeDescriptor.GetProperties(Me.oHostSurface)("MainContainer"))

            oPanel.HostSurface = Me.oHostSurface
            oPanel.Location = New Point(0, 0)
            ' The panel fills the host surface's client area at creation. For example, a 400x300
            ' client area gives a 400x300 panel at 0,0.
            oPanel.Size = Me.oHostSurface.ClientRectangle.Size
            Me.oHostSurface.MainContainer = oPanel

            ' Notify the property grid that MainContainer has changed
            Me.RaiseComponentChanged(TypeDescriptor.GetProperties(Me.oHostSurface)("MainContainer"), Nothing, Nothing)

            Dim oPanelDesigner As ComponentDesigner = DirectCast(Me.oDesignerHost.GetDesigner(oPanel), ComponentDesigner)
            ' This runs after the panel is attached as MainContainer; passing Nothing supplies no
            ' default values.
            oPanelDesigner.InitializeNewComponent(Nothing)

            oTrans.Commit()
        Catch E As Exception
            Dim MyUIService As System.Windows.Forms.Design.IUIService = DirectCast(Me.GetService(GetType(System.Windows.Forms.Design.IUIService)), System.Windows.Forms.Design.IUIService)
            MyUIService.ShowMessage(E.ToString)
            oTrans.Cancel()
        End Try
    End Sub


End Class

End Namespace
