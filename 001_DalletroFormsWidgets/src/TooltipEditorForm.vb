''' <summary>
''' Lets a user choose whether a widget has a super tooltip. SetToolTipItem must be called before
''' the form loads so Load can tick the checkbox when an item exists. Checking the box creates an
''' item only if none is held, so unchecking and rechecking keeps the same one. GetToolTipItem
''' returns it only while checked, else Nothing.
''' </summary>
Friend NotInheritable Class TooltipEditorForm

    Public Function GetToolTipItem() As Widgets.SuperToolTipItem
        If CheckBox_HasTip.Checked = True Then
            Return PrivateToolTip
        Else
            Return Nothing
        End If
    End Function

    Public Sub SetToolTipItem(ByVal ItemCollection As Widgets.SuperToolTipItem)
        PrivateToolTip = ItemCollection
    End Sub

    Private Sub TooltipEditorForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If PrivateToolTip Is Nothing Then
            CheckBox_HasTip.Checked = False
        Else
            CheckBox_HasTip.Checked = True
        End If
    End Sub

    Private Sub CheckBox_HasTip_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBox_HasTip.CheckedChanged
        If (CheckBox_HasTip.Checked = True) And (PrivateToolTip Is Nothing) Then
            PrivateToolTip = New Widgets.SuperToolTipItem
        End If
    End Sub

    Dim PrivateToolTip As Widgets.SuperToolTipItem
End Class
