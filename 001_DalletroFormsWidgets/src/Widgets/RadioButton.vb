Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Namespace Widgets
    <ToolboxBitmap(GetType(ToolboxImages), "RadioButton-icon.png")> _
    <DefaultEvent("CheckedChanged")> _
    Public Class RadioButton
        Inherits Button

        Protected oCheckRect As Rectangle

        Public Event CheckedChanged()
        Public Sub New()
            ' Auto-sizing is on by default.
            bAutoSize = True
        End Sub

        ''' <summary>Gets or sets whether radio button is checked.</summary>
        Public Overrides Property Checked() As Boolean
            Get
                Return bChecked
            End Get
            Set(ByVal Value As Boolean)
                ' Raised only on an actual change, so re-checking a checked button raises nothing.
                If bChecked <> Value Then
                    bChecked = Value
                    RaiseEvent CheckedChanged()
                    Invalidate()
                End If

            End Set
        End Property


        ''' <summary>Gets rectangle of the CheckCircle.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property CircleBounds() As Rectangle
            Get
                Return oCheckRect
            End Get
        End Property

        ''' <summary>Retrieves the Prefered Size of this widget and all its contents</summary>
        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Dim oSize As Size = MyBase.GetPreferedSize(g)
            ' Adds 14 px of width for the check circle. Example: 60x20 becomes 74x20.
            Return New Size(oSize.Width + 14, oSize.Height)
        End Function

        ''' <summary>
        ''' Places the 13x13 circle at the left of the padded area, centred vertically; the text
        ''' starts 14 px in, the width GetPreferedSize adds.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            MyBase.InternalLayout(g)
            oCheckRect = New Rectangle(oBoundsWithoutPadding.Left, oBoundsWithoutPadding.Top + (oBoundsWithoutPadding.Height - 13) \ 2, 13, 13)
            oTextBounds = New Rectangle(oBoundsWithoutPadding.Left + 14, oTextBounds.Top, oTextBounds.Right - oBoundsWithoutPadding.Left - 14, oTextBounds.Height)
        End Sub

        ''' <summary>Radio button - custom rendering</summary>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            MyBase.OnDrawForeground(e)
            e.Renderer.DrawRadioButton(e.Graphics, Me, 255)
        End Sub

        ''' <summary>Radio button draws no background</summary>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        End Sub

        ''' <summary>Raises StateChanged event.</summary>
        ''' <param name="oChange">Event parameters.</param>
        Protected Overrides Sub OnStateChanged(ByVal oChange As Animation.AnimationEvent)
            If bEnabled Then Invalidate()
        End Sub

        ''' <summary>Sets checked state of all sibling radio buttons</summary>
        ''' <param name="bChecked">Checked state to set to the siblings.</param>
        Protected Sub SetOtherOnesStatus(ByVal bChecked As Boolean)
            ' The group is every RadioButton sharing this parent container; buttons elsewhere are
            ' not affected.
            Dim oParent As ContainerBase = ParentContainer
            If Not oParent Is Nothing Then
                For Each w As WidgetBase In oParent.Children
                    Dim oBtn As RadioButton = TryCast(w, RadioButton)
                    If Not oBtn Is Nothing AndAlso oBtn IsNot Me Then
                        oBtn.Checked = bChecked
                    End If
                Next
            End If
        End Sub


        ''' <summary>Raises MouseDown event.</summary>
        ''' <param name="e">Event parameter.</param>
        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            If bEnabled AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                ' Siblings are unchecked before this one is checked, so their CheckedChanged
                ' events fire first. Setting Checked directly does not uncheck siblings; only a
                ' left click on an enabled button does.
                SetOtherOnesStatus(False)
                Checked = True
            End If

        End Sub

    End Class
End Namespace
