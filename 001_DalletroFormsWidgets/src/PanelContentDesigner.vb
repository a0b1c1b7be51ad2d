' Designer for a panel whose child surface lies below its caption. It builds a rectangle relative
' to the widget's own origin, starting at the padded area and moved down by 4 pixels plus the
' caption height. The panel's dock layout then turns this into the final surface area.
Imports Dalletro.Forms.Widgets.Layout
Imports Dalletro.Forms.Widgets.Widgets

Friend NotInheritable Class PanelContentDesigner
    Inherits ContainerWidgetDesigner

    Protected Friend Overrides Function GetSurfaceBounds() As Rectangle

        ' The widget must be castable to Panel, ContainerBase and GroupBox, otherwise a DirectCast
        ' here throws.
        Dim layout As DockLayout = DirectCast(Me.oWidget, Panel).LayoutEngine
        Return layout.GetRectAfterLayout(
            DirectCast(Me.oWidget, ContainerBase),
            New Rectangle(
                Me.oWidget.BoundsWithoutPadding.Left - Me.oWidget.Bounds.Left,
                Me.oWidget.BoundsWithoutPadding.Top - Me.oWidget.Bounds.Top + 4 +
                    DirectCast(Me.oWidget, GroupBox).CaptionSize.Height,
                Me.oWidget.BoundsWithoutPadding.Width,
                Me.oWidget.BoundsWithoutPadding.Height - 4 -
                    DirectCast(Me.oWidget, GroupBox).CaptionSize.Height))
    End Function
End Class
