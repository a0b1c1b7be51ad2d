Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Widgets

Friend Class GalleryDesigner
    Inherits ContainerWidgetDesigner

    Protected _cachedBounds As Rectangle

    Public Overrides Sub Initialize(ByVal widgetComponent As IComponent)
        MyBase.Initialize(widgetComponent)

        ' The disabled verb is kept enabled; invoking it pushes the Width property through
        ' ChangeComponentProperty.
        Me.DisabledVerb.Enabled = True
    End Sub

    ''' <summary>
    ''' Because Initialize leaves the disabled verb enabled, invoking it re-raises the gallery's
    ''' Width change and does not disable anything.
    ''' </summary>
    Protected Overrides Sub OnDisabledVerbInvoked(ByVal sender As Object, ByVal e As EventArgs)
        Me.TriggerWidthChanged()
    End Sub

    Private Sub TriggerWidthChanged()
        ' DirectCast requires the designed widget to be a Ribbon.Gallery and throws
        ' InvalidCastException for any other type.
        DesignerUtilities.ChangeComponentProperty(Me, DirectCast(Me.oWidget, Ribbon.Gallery), "Width")
    End Sub

    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            ' Only gallery buttons and menu headings are proposed as children of this container.
            Return New Type() {GetType(Ribbon.GalleryButton), GetType(MenuHeading)}
        End Get
    End Property
End Class
