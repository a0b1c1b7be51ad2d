' Designer behavior behind the status bar's arrow glyphs. Pressing the mouse on the left arrow
' expands the bar and pressing on the right arrow collapses it, each only when the
' StatusBarDesigner reports the change as allowed. Returning False leaves the press unhandled, so
' normal designer processing continues.
Imports System.Windows.Forms.Design.Behavior

Friend Class ToggleBehavior
    Inherits Behavior

    Private designer As StatusBarDesigner
    Private side As StatusBarGlyphKind

    Public Sub New(ByVal designer As StatusBarDesigner, ByVal side As StatusBarGlyphKind)
        MyBase.New()
        Me.side = side
        Me.designer = designer
    End Sub

    Public Overrides Function OnMouseDown(ByVal g As Glyph, ByVal button As MouseButtons, ByVal mouseLoc As Point) As Boolean

        If Not Me.designer Is Nothing AndAlso Not Me.designer Is Nothing Then
            Select Case Me.side
                Case StatusBarGlyphKind.Left
                    If Me.designer.CanExpand() Then
                        Me.designer.SetExpanded(True)
                    End If
                Case StatusBarGlyphKind.Right
                    If Me.designer.CanCollapse() Then
                        Me.designer.SetExpanded(False)
                    End If
            End Select
        End If
        Return False
    End Function
End Class
