' Dialog that lists a caller-supplied set of types and reports the one chosen. SetAvailableTypes
' must be called before the form loads, because the list box is bound to the list only in the Load
' handler. GetSelectedType returns Nothing when no item is selected.
Imports Dalletro.Forms.Widgets.Widgets

Friend NotInheritable Partial Class TypePickerDialog
    Private _types As List(Of Type)
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function GetSelectedType() As Type
        If Me.ListBoxTypes.SelectedIndices.Count > 0 Then
            Return CType(Me.ListBoxTypes.SelectedItem, Type)
        End If
        Return Nothing
    End Function

    Public Function GetAvailableTypes() As List(Of Type)
        Return _types
    End Function

    Public Sub SetAvailableTypes(ByVal value As List(Of Type))
        _types = value
    End Sub

    Private Sub TypePickerDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If _types IsNot Nothing Then
            Me.ListBoxTypes.DataSource = _types
        End If
    End Sub
End Class
