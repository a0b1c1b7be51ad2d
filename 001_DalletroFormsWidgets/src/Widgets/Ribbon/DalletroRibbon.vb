Imports System.ComponentModel

Imports System.Drawing
Imports System.Windows.Forms

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents a host surface for the ribbon, the root of widgets tree.
    ''' </summary>
    ''' <example>To create a ribbon on your aplication, add DalletroRibbon object to your form and set its MainContainer property to an instance of ribbon class.
    ''' Also, don't forget to set the form's layotsystem to a Dalletro.Forms.Widgets.Layout.DockLayoutSystem instance.</example>
    <System.ComponentModel.LicenseProvider(GetType(ProductLicenseProvider))> _
    <Designer(GetType(Design.DalletroRibbonDesigner))> _
    Public Class DalletroRibbon
        Inherits HostSurfaceBase

        Sub New()
            ' Matches the DefaultValue of Top on Dock, so the designer does not serialize the
            ' default.
            Dock = DockStyle.Top
        End Sub

        Public Overrides Property MainContainer() As Dalletro.Forms.Widgets.Widgets.ContainerBase
            Get
                Return oParentContainer
            End Get
            Set(ByVal value As ContainerBase)
                If Not oRibbon Is Nothing Then
                    RemoveHandler oRibbon.HeightChanged, AddressOf OnProperRibbonHeightChanged
                End If
                oParentContainer = value
                ' The value must be a Ribbon; CType fails for other container types. HeightChanged
                ' keeps the surface height in step with the ribbon.
                oRibbon = CType(value, Ribbon)
                If Not oParentContainer Is Nothing Then
                    oParentContainer.HostSurface = Me
                End If
                If Not oRibbon Is Nothing Then
                    AddHandler oRibbon.HeightChanged, AddressOf OnProperRibbonHeightChanged
                End If

            End Set
        End Property

        ''' <summary>
        ''' The surface height follows the ribbon's own height rather than the docking layout.
        ''' </summary>
        Private Sub OnProperRibbonHeightChanged()
            Me.Height = MainContainer.Height
        End Sub

        <DefaultValue(GetType(DockStyle), "Top")> _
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
                ' Default 400x140 for a new ribbon surface.
                Return New Size(400, 140)
            End Get
        End Property


    End Class
End Namespace
