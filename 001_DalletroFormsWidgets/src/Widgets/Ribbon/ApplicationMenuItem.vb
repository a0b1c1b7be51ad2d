' A menu item styled for ApplicationMenu. It sizes itself from its text and an optional
' description, and draws its text 38 px in, with an optional 16 px image and a right arrow when it
' has a popup. ShowPopupMenu opens the popup as a 250 px wide panel over the parent menu's right
' padding column, and only when the item's container is an ApplicationMenu. A change to
' Description calls PreferedSizeChanging, because GetPreferedSize measures the description.
Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represents an item in an ApplicationMenu
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ApplicationMenuItem
        Inherits MenuItem

        ''' <summary>
        ''' Hidden from the property grid. An equal value is ignored; otherwise the new value is
        ''' stored and PreferedSizeChanging is called.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property Description() As String
            Get
                Return sDescription
            End Get
            Set(ByVal value As String)
                If value = sDescription Then
                    Return
                End If

                sDescription = value
                PreferedSizeChanging()
            End Set
        End Property

        ''' <summary>
        ''' Not used in this kind of MenuItem
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Overrides Property Checked() As Boolean
            Get
                ' This passes straight through to the base class and is only hidden from the
                ' property grid.
                Return MyBase.Checked
            End Get
            Set(ByVal value As Boolean)
                MyBase.Checked = value
            End Set
        End Property

        ''' <see cref="Widget.GetPreferedSize">GetPreferedSize</see>
        ''' <remarks></remarks>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            Dim oMeasure As Size = TextRenderer.MeasureText(sText, Me.Font)

            If Not String.IsNullOrEmpty(sDescription) Then
                ' The description is measured with a 200x10 proposed size, and its height then
                ' sets the item height.
                Dim oMeasure2 As Size = TextRenderer.MeasureText(Me.sDescription, Me.Font, New Size(200, 10))

                ' Example: text 80 px wide and description 120x26 give (80+43, max(22+26, 38)) =
                ' (123, 48).
                Return New Size(Math.Max(oMeasure.Width, oMeasure2.Width) + 27 + 16, Math.Max(22 + oMeasure2.Height, 38))
            ElseIf Not oPopup Is Nothing Then
                'Add width of popup glyph
                oMeasure.Width += 12
                ' 12 px is added for the arrow glyph, so 80 px of text gives 135x38.
                Return New Size(oMeasure.Width + 27 + 16, 38)
            Else
                Return New Size(oMeasure.Width + 27 + 16, 38)
            End If
        End Function

        ''' <summary>
        ''' MenuItem.ShowPopupMenu override to fit this ApplicationMenu style of presentation
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overrides Sub ShowPopupMenu()

            If Not oContainer Is Nothing Then
                ' TryCast gives Nothing for any other container, and then no popup is shown.
                Dim oContainerMenu As ApplicationMenu = TryCast(oContainer, ApplicationMenu)

                If Not oContainerMenu Is Nothing Then
                    Dim oPoint As Point = Me.HostSurface.PointToScreen(oContainerMenu.BoundsInSurface.Location)
                    ' The popup height equals the menu's content height: a 216 px menu with
                    ' padding 6,19,256,28 and no margin gives 216-47 = 169.
                    Dim oSize As Object = New Size(250, oContainerMenu.Height - oContainerMenu.Padding.Vertical - oContainerMenu.Margin.Vertical)

                    ' With width 355, right padding 256 and top padding 19, the screen point moves
                    ' by (99,19), which is the left edge of the padding column.
                    oPoint.Offset(oContainerMenu.Width - oContainerMenu.Padding.Right - oContainerMenu.Margin.Right, oContainerMenu.Padding.Top + oContainerMenu.Margin.Top)
                    Me.oPopup.ShowPopup(oPoint, Me.HostSurface.Handle, True, oSize, PopupProjection.Right)
                End If
            End If
        End Sub


        ''' <see cref="Widget.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            ' The text starts 38 px in from the item's left edge.
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, New Point(oBounds.Left + 38, oBounds.Top + 11), e.Renderer.DarkForeColor, TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)

            If Not oImage Is Nothing Then
                ' The enabled look follows this item's own bEnabled, unlike the arrow below.
                DrawingHelpers.DrawImage(e.Graphics, oImage, New Rectangle(oBounds.Left + 3, oBounds.Top + 3, 16, 16), ContentAlignment.TopLeft, Me.bEnabled)
            End If

            If Not oPopup Is Nothing Then
                ' The arrow sits 8 px inside the right edge at the vertical centre; a 38 px item
                ' puts it at Top+19.
                DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(Me.IsInheritedEnabled), New Point(oBounds.Right - 8, oBounds.Top + (oBounds.Height / 2)), DrawingHelpers.GlyphType.RightArrow)

            End If
        End Sub
    End Class
End Namespace
