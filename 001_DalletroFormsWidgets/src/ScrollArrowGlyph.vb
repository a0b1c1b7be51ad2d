' Draws a small left or right arrow beside a status bar's extension area in the designer and
' routes presses on it to ToggleBehavior, which expands or collapses the bar. Bounds places the
' arrow using the widget's surface bounds and the bar's extension location, then maps it into
' adorner-window coordinates. The arrow is painted and shows a hand cursor only while the widget
' is selected.
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Design
Imports Dalletro.Forms.Widgets.Widgets

Partial Friend Class ScrollArrowGlyph
    Inherits Glyph

    ''' <Summary> 
    ''' Defines behavior service. 
    ''' </Summary> 
    Protected BehaviorService As BehaviorService
    Protected Widget As WidgetBase
    ''' 
    ''' <Summary> 
    ''' Widget designer. 
    ''' </Summary> 
    Protected Designer As WidgetBaseDesigner
    Private bar As Dalletro.Forms.Widgets.Widgets.StatusBar
    Private side As StatusBarGlyphKind

    Public Sub New(ByVal behaviorService As BehaviorService, ByVal widget As WidgetBase, ByVal designer As WidgetBaseDesigner, ByVal side As StatusBarGlyphKind)

        ' The designer must be a StatusBarDesigner and the widget a StatusBar, since the
        ' DirectCast calls here throw InvalidCastException for any other type.
        MyBase.New(New ToggleBehavior(DirectCast(designer, StatusBarDesigner), side))
        Me.BehaviorService = behaviorService
        Me.Widget = widget

        Me.bar = DirectCast(widget, Dalletro.Forms.Widgets.Widgets.StatusBar)
        Me.side = side
        Me.Designer = designer
    End Sub
    ''' 
    ''' <Summary> 
    ''' Overrides Glyph.Bounds to return a calculated value. 
    ''' </Summary> 
    Public Overrides ReadOnly Property Bounds() As Rectangle
        Get
            Dim rect As Rectangle = Widget.BoundsInSurface

            ' The extension rectangle's location is applied as an offset within the widget, so
            ' rect.Left becomes the extension's left edge in surface coordinates.
            Dim barS As Point = Me.bar.ExtensionRect.Location
            rect.Offset(barS)
            Dim result As Rectangle

            ' Both arrows are 9 pixels wide and 3 pixels shorter than the widget, and sit on
            ' either side of the extension edge. With the edge at x = 100, the left arrow spans 88
            ' to 97 and the right arrow spans 103 to 112. Any other side value leaves result as an
            ' empty rectangle at 0,0.
            Select Case Me.side
                Case StatusBarGlyphKind.Left
                    result = New Rectangle(rect.Left - 12, rect.Top, 9, rect.Height - 3)
                Case StatusBarGlyphKind.Right
                    result = New Rectangle(rect.Left + 3, rect.Top, 9, rect.Height - 3)
            End Select

            ' Shift the glyph bounds over by the amount that the control has been scrolled.
            result.Offset(Me.BehaviorService.ControlToAdornerWindow(Me.Widget.HostSurface))

            Return result

        End Get
    End Property

    ''' <summary>
    ''' The arrows are shown while the status bar is selected in the designer.
    ''' </summary>
    Private Function ShowsDesignerOverlay() As Boolean
        ' Without a site the widget is not hosted in a designer, so nothing is shown.
        If Me.Widget.Site Is Nothing Then Return False
        Dim oSelection As System.ComponentModel.Design.ISelectionService = TryCast(Me.Widget.Site.GetService(GetType(System.ComponentModel.Design.ISelectionService)), System.ComponentModel.Design.ISelectionService)
        Return oSelection IsNot Nothing AndAlso oSelection.GetComponentSelected(Me.Widget)
    End Function

    ''' <summary>
    ''' Returning Nothing tells the behavior service this glyph was not hit, so the arrows of an
    ''' unselected bar do not receive presses.
    ''' </summary>
    Public Overrides Function GetHitTest(ByVal cursor As Point) As Cursor
        If Me.ShowsDesignerOverlay() Then
            If Me.Bounds.Contains(cursor) Then
                Return Cursors.Hand
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Sub Paint(ByVal e As PaintEventArgs)

        If Me.ShowsDesignerOverlay() Then
            Dim r As Rectangle = Me.Bounds

            ' Alpha 150 of 255 lightens whatever lies beneath while leaving it partly visible.
            Using backBrush As SolidBrush = New SolidBrush(Color.FromArgb(150, Color.White))
                e.Graphics.FillRectangle(backBrush, r)
            End Using
            e.Graphics.DrawRectangle(Pens.Red, r)

            Select Case Me.side
                Case StatusBarGlyphKind.Left
                    ' Each triangle runs from Top+5 to Top+15 inside the 9-pixel-wide box. The
                    ' left arrow's tip is at Left+2 and the right arrow's at Left+7, so the two
                    ' arrows point away from each other.
                    e.Graphics.FillPolygon(Brushes.Red, New Point() {New Point(r.Left + 7, r.Top + 5), New Point(r.Left + 7, r.Top + 15), New Point(r.Left + 2, r.Top + 10)})
                Case StatusBarGlyphKind.Right
                    e.Graphics.FillPolygon(Brushes.Red, New Point() {New Point(r.Left + 2, r.Top + 5), New Point(r.Left + 2, r.Top + 15), New Point(r.Left + 7, r.Top + 10)})
            End Select
        End If
    End Sub
End Class
