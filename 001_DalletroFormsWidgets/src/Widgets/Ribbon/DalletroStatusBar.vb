' A host surface docked to the bottom of its form that holds a status bar as its root container.
Imports System.ComponentModel

Imports System.Drawing
Imports System.Windows.Forms

Namespace Widgets.Ribbon

    <System.ComponentModel.LicenseProvider(GetType(ProductLicenseProvider))> _
    <Designer(GetType(Design.DalletroStatusBarDesigner))> _
    Public Class DalletroStatusBar
        Inherits HostSurfaceBase

        Private oStatus As StatusBar

        Sub New()
            Dock = DockStyle.Bottom
        End Sub

        Public Overrides Property MainContainer() As Dalletro.Forms.Widgets.Widgets.ContainerBase
            Get
                Return oParentContainer
            End Get
            Set(ByVal value As ContainerBase)
                ' The value must be a non-null StatusBar. The cast fails for any other container
                ' type, and the next lines call members on it.
                oParentContainer = value
                oStatus = CType(value, StatusBar)
                oParentContainer.HostSurface = Me
                oParentContainer.OnPreRender()
            End Set
        End Property

        <DefaultValue(GetType(DockStyle), "Bottom")> _
        Public Overrides Property Dock() As DockStyle
            Get
                Return MyBase.Dock
            End Get
            Set(ByVal value As DockStyle)
                MyBase.Dock = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                ' The default is 22 pixels high. With the bottom dock, the width follows the
                ' parent.
                Return New Size(400, 22)
            End Get
        End Property


    End Class
End Namespace
