' A ComboBox styled for the ribbon: its drop-down button runs in ribbon mode, its background comes
' from the renderer's ribbon text-widget drawing, and entering or leaving with the mouse repaints
' the whole box.
Imports System.Drawing
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets.Ribbon

<System.Drawing.ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "ribboncombobox.png")> _
<Widget(True)> _
Public Class RibbonComboBox
    Inherits ComboBox

    Public Sub New()
        MyBase.New()
        Me.oButton.SetMode(ComboBoxButtonMode.Ribbon)
    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawRibbonTextWidgetBackground(e.Graphics, Me)
    End Sub

    Protected Overrides Sub LayoutButton()
        ' The button is 15 px wide, sits flush with the right of the area inside the margins and
        ' takes that area's full height; for example, an inner width of 100 and a left margin of 2
        ' give X 87.
        Me.oButton.SetBoundsCore(Me.oBoundsWithoutMargins.Width - 15 + Me.oMargin.Left, Me.oMargin.Top, 15, Me.oBoundsWithoutMargins.Height, Windows.Forms.BoundsSpecified.All)
    End Sub

    Protected Friend Overrides Sub OnMouseEnter()
        MyBase.OnMouseEnter()
        Me.Invalidate()
    End Sub

    Protected Friend Overrides Sub OnMouseLeave()
        MyBase.OnMouseLeave()
        Me.Invalidate()
    End Sub

End Class

End Namespace
