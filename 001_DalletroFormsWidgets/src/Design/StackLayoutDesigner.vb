' Handles drag and drop for stack layout containers, where a child's position in Children, not its
' Location, decides where it goes. During a drag, OnDragOver records in dropTargetW the child
' under the cursor and repaints when that changes. DrawDragInsertion then draws a red arrowed line
' at that child's leading edge, or after the last child when no child is hovered. OnDragDrop
' removes the dragged widget and reinserts it before dropTargetW, or appends it, within one
' designer transaction, so the drop uses whatever target the last drag-over recorded.
Option Explicit On
Option Infer Off
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel.Design

Namespace Design
Class StackLayoutDesigner
    Inherits ContainerWidgetDesigner

    ''' <summary>
    ''' The child under the cursor at the last drag-over, or Nothing when no child is hovered;
    ''' shared by drawing and drop.
    ''' </summary>
    Private dropTargetW As Widgets.WidgetBase

    ''' <summary>
    ''' Returns the first child whose Bounds contain pt, which must already be in this container's
    ''' coordinates, or Nothing if no child does.
    ''' </summary>
    Private Function GetHoverOnWidget(pt As Point) As Dalletro.Forms.Widgets.Widgets.WidgetBase
        For Each w As Dalletro.Forms.Widgets.Widgets.WidgetBase In CType(Me.oWidget, Dalletro.Forms.Widgets.Widgets.ContainerBase).Children
            If w.Bounds.Contains(pt) Then
                Return w
            End If
        Next
        Return Nothing
    End Function
    Public Overrides Sub OnDragOver(e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Dim pt As New Point(e.X, e.Y)
        Dim origin As Point = oWidget.BoundsInSurface.Location
        ' The screen point goes to surface client coordinates, then this widget's surface origin
        ' is subtracted so it matches the children's Bounds.
        pt = Me.oWidget.HostSurface.PointToClient(pt)
        pt.Offset(-origin.X, -origin.Y)
        Dim oHoverWidget As Widgets.WidgetBase
        oHoverWidget = GetHoverOnWidget(pt)
        ' Repaints only when the hovered child changes, not on every mouse move.
        If oHoverWidget IsNot dropTargetW Then
            dropTargetW = oHoverWidget
            oWidget.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Horizontal layouts get a vertical line and Vertical layouts get a horizontal line; any other
    ''' layout type draws nothing.
    ''' </summary>
    Protected Overrides Sub DrawDragInsertion(grfx As Graphics)
        Using oPen As New Pen(Color.Red)
            oPen.EndCap = LineCap.ArrowAnchor
            oPen.StartCap = LineCap.ArrowAnchor
            Dim pos As Integer
            Select Case DirectCast(oWidget, Widgets.StackLayoutContainer).LayoutType
                Case Widgets.StackLayoutType.HorizontalLtoR
                    If dropTargetW IsNot Nothing Then
                        grfx.DrawLine(oPen, oWidget.Bounds.Left + dropTargetW.Bounds.Left, oWidget.Bounds.Top, oWidget.Bounds.Left + dropTargetW.Bounds.Left, oWidget.Bounds.Bottom)
                    Else
                        ' With no hover target the line goes after the last child, e.g. container
                        ' Left 10 and last child Right 90 give x = 100; an empty container gives
                        ' 11.
                        If CType(oWidget, Widgets.ContainerBase).Children.Count > 0 Then pos = oWidget.Bounds.Left + CType(oWidget, Widgets.ContainerBase).Children(CType(oWidget, Widgets.ContainerBase).Children.Count - 1).Bounds.Right Else pos = oWidget.Bounds.Left + 1
                        grfx.DrawLine(oPen, pos, oWidget.Bounds.Top, pos, oWidget.Bounds.Bottom)
                    End If
                Case Widgets.StackLayoutType.Vertical
                    If dropTargetW IsNot Nothing Then
                        grfx.DrawLine(oPen, oWidget.Bounds.Left, oWidget.Bounds.Top + dropTargetW.Top, oWidget.Bounds.Right, oWidget.Bounds.Top + dropTargetW.Bounds.Top)
                    Else
                        ' Same rule on the vertical axis: container Top plus the last child's
                        ' Bottom, or Top + 1 when there are no children.
                        If CType(oWidget, Widgets.ContainerBase).Children.Count > 0 Then pos = oWidget.Bounds.Top + CType(oWidget, Widgets.ContainerBase).Children(CType(oWidget, Widgets.ContainerBase).Children.Count - 1).Bounds.Bottom Else pos = oWidget.Bounds.Top + 1
                        grfx.DrawLine(oPen, oWidget.Bounds.Left, pos, oWidget.Bounds.Right, pos)
                    End If
            End Select
        End Using
    End Sub

    Public Overrides Sub OnDragDrop(e As System.Windows.Forms.DragEventArgs)
        Me.bDraggingOver = False
        Dim dob As WidgetDataObject
        dob = TryCast(e.Data, WidgetDataObject)
        If dob IsNot Nothing Then
            If dob.WidgetList.Count > 0 Then
                Dim w As Widgets.WidgetBase
                Dim oNewCont, oContW As Widgets.ContainerBase
                w = dob.WidgetList(0)
                oNewCont = CType(oWidget, Widgets.ContainerBase)
                oContW = w.ParentContainer
                If w IsNot Nothing AndAlso oNewCont IsNot Nothing AndAlso oContW IsNot Nothing Then
                    Dim oDT As System.ComponentModel.Design.DesignerTransaction
                    oDT = Me.oDesignerHost.CreateTransaction("Move Widget(s) " & w.ToString)
                    If oNewCont Is oContW Then
                        Dim indx As Integer
                        ' Same container: the list is rebuilt only when the target's index differs
                        ' from the widget's own, so dropping a widget onto itself changes nothing.
                        If oNewCont.Children.IndexOf(dropTargetW) <> oNewCont.Children.IndexOf(w) Then
                            Me.oComponentChangeService.OnComponentChanging(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"))
                            ' The widget is removed before the target's index is read, so indx is
                            ' the target's position without w, and w lands just before the target.
                            oContW.Remove(w)
                            If dropTargetW Is Nothing Then
                                oNewCont.Add(w)
                            Else
                                indx = oNewCont.Children.IndexOf(dropTargetW)
                                oNewCont.Children.Insert(w, indx)
                            End If
                            Me.oComponentChangeService.OnComponentChanged(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"), Nothing, Nothing)
                            RemoveSelection()
                            Me.oSelectionService.SetSelectedComponents(New Object() {w}, System.ComponentModel.Design.SelectionTypes.Click)

                        End If
                        oContW.Invalidate()
                    Else
                        '' Move widgets from old parent to new parent (newContainer)
                        Me.oComponentChangeService.OnComponentChanging(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"))
                        oContW.Remove(w)
                        Me.oComponentChangeService.OnComponentChanged(oContW, System.ComponentModel.TypeDescriptor.GetProperties(oContW)("Children"), Nothing, Nothing)
                        Me.oComponentChangeService.OnComponentChanging(oNewCont, System.ComponentModel.TypeDescriptor.GetProperties(oNewCont)("Children"))
                        ' Uses the target recorded by the last OnDragOver; with none, the widget
                        ' is appended at the end.
                        If dropTargetW Is Nothing Then
                            oNewCont.Add(w)
                        Else
                            Dim idx As Integer
                            idx = oNewCont.Children.IndexOf(dropTargetW)
                            oNewCont.Children.Insert(w, idx)
                        End If
                        Me.oComponentChangeService.OnComponentChanged(oNewCont, System.ComponentModel.TypeDescriptor.GetProperties(oNewCont)("Children"), Nothing, Nothing)

                        RemoveSelection()
                        Me.oSelectionService.SetSelectedComponents(New Object() {w}, System.ComponentModel.Design.SelectionTypes.Click)
                    End If
                    ' One commit covers the removal, insertion and reselection as a single undo
                    ' step.
                    oDT.Commit()
                End If
            End If
        End If

    End Sub

End Class
End Namespace
