' Modal property-grid editor for SuperToolTipItem values. It opens a TooltipEditorForm loaded with
' the current item, returns the edited item when the dialog ends with OK, and otherwise returns
' the original value unchanged.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.widgets.Design

Friend NotInheritable Class SuperToolTipItemEditor : Inherits UITypeEditor


    Overloads Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As System.IServiceProvider, value As [Object]) As [Object]
        Dim retVal As [Object]
        ' Using disposes the form once the dialog closes, whether it was accepted or not.
        Using fe As New TooltipEditorForm
            fe.SetToolTipItem(DirectCast(value, SuperToolTipItem))

            If fe.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                retVal = fe.GetToolTipItem()
            Else
                ' Handing back the same object on cancel leaves the property as it was.
                retVal = value
            End If
        End Using
        Return retVal

    End Function


End Class
