' A panel used as one page under a PageSwitcher and linked to the TabButton that shows it. Its
' Text and Image setters store the value and then notify the linked button, which reads them back
' and remeasures. Activation and the active flag both go through the parent PageSwitcher, so a
' page under any other parent never becomes active.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace Widgets
<Designer(GetType(StaticWidgetDesigner))> _
Public Class TabPage
    Inherits Panel
    Implements ITabPage

    Protected oRelatedTabButton As TabButton
    Public Property RelatedTabButton() As TabButton Implements ITabPage.RelatedTabButton
        Get
            Return oRelatedTabButton
        End Get
        Set(ByVal value As TabButton)
            ' Set by the TabButton constructor.
            oRelatedTabButton = value
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' The button reads the text back from this page; assigning to it only triggers its
            ' remeasure.
            If oRelatedTabButton IsNot Nothing Then
                oRelatedTabButton.Text = value
            End If
        End Set
    End Property

    Public Overrides Property Image() As System.Drawing.Bitmap
        Get
            Return MyBase.Image
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            MyBase.Image = value
            If oRelatedTabButton IsNot Nothing Then
                oRelatedTabButton.Image = value
            End If
        End Set
    End Property

    Public Sub Activate() Implements ITabPage.Activate
        ' Does nothing unless the parent is a PageSwitcher. In design mode the page is also
        ' selected in the designer after activation.
        If ParentContainer IsNot Nothing Then
            Dim P As PageSwitcher = TryCast(ParentContainer, PageSwitcher)
            If P IsNot Nothing Then
                P.ActivatePage(Me)

                If DesignMode Then
                    Dim Designer As Dalletro.Forms.Widgets.Design.WidgetBaseDesigner = GetDesigner()
                    If Designer IsNot Nothing Then
                        Designer.SelectWidget()
                    End If
                End If
            End If
        End If
    End Sub


    Public ReadOnly Property IsActive() As Boolean Implements ITabPage.IsActive
        Get
            If ParentContainer IsNot Nothing Then
                Dim P As PageSwitcher = TryCast(ParentContainer, PageSwitcher)
                If P IsNot Nothing Then
                    ' Active means the parent switcher's ActivePage is this exact instance.
                    Return P.ActivePage Is Me
                End If
            End If
            Return False
        End Get
    End Property

    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        CalculateBounds()
        ' Child layout uses an area relative to the page, inset 1 pixel left, 2 top, 1 right and 1
        ' bottom. With no padding and a 100 by 80 page, this gives a rectangle at 1,2 of 98 by 77.
        Me.oLayoutEngine.Layout(Me, New Rectangle( _
                                        oBoundsWithoutPadding.Left - oBounds.Left + 1, _
                                         oBoundsWithoutPadding.Top - oBounds.Top + 2, _
                                         oBoundsWithoutPadding.Width - 2, _
                                         oBoundsWithoutPadding.Height - 3))
    End Sub
End Class

End Namespace
