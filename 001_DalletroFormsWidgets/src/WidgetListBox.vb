Imports System.Drawing.Imaging

''' <summary>
''' Owner-drawn list of widgets showing each type's toolbox bitmap at 16x16 followed by the
''' component's site name.
''' </summary>
<System.ComponentModel.ToolboxItem(False)>
Friend NotInheritable Class WidgetListBox
    Inherits System.Windows.Forms.ListBox

    Public Sub New()
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        AddHandler Me.DrawItem, AddressOf Me.DrawItemEventHandler

        ' 18 pixels fits the 16-pixel icon drawn 2 pixels below the row top.
        Me.ItemHeight = 18
    End Sub

    Private Sub DrawItemEventHandler(
        ByVal sender As Object, ByVal e As DrawItemEventArgs)

        ' Nothing is drawn for index -1, which an empty list reports, or while the list itself is
        ' being designed.
        If (e.Index >= 0 And Not Me.DesignMode) Then

            Dim aItems As Dalletro.Forms.Widgets.Widgets.WidgetBase = TryCast(Me.Items(e.Index), Dalletro.Forms.Widgets.Widgets.WidgetBase)
            Dim tab As Integer = 3
            Dim imgNext As Bitmap

            ' Rows that are not widgets are left unpainted.
            If aItems IsNot Nothing Then

                Dim attrib As ToolboxBitmapAttribute() =
            DirectCast((aItems.GetType.GetCustomAttributes(
                GetType(ToolboxBitmapAttribute), False)), ToolboxBitmapAttribute())

                ' Text starts 18 pixels in whether or not an icon was found.
                tab = 18

                If attrib.Length > 0 Then
                    imgNext = CType(attrib(0).GetImage(aItems.GetType), Bitmap)

                    e.Graphics.DrawImage(imgNext,
                                         e.Bounds.X + 2,
                                         e.Bounds.Y + 2, 16, 16)
                    imgNext.Dispose()
                End If

                ' The background is filled only behind the text area, leaving one pixel at the top
                ' and bottom of the row.
                Dim rect As Rectangle =
                New Rectangle(e.Bounds.X + tab,
                e.Bounds.Y + 1,
                e.Bounds.Width - (e.Bounds.X + tab),
                e.Bounds.Height - 2)

                '** Create a solid brush of the current backcolour of item
                Using b As New SolidBrush(BackColor)
                    '** Flush the back so we clear the old paint
                    e.Graphics.FillRectangle(b, rect)
                End Using

                If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                    '** If selected then put a highlighted back
                    e.Graphics.FillRectangle(SystemBrushes.Highlight, rect)

                    '** Put a focus rectangle around the object if focused
                    If Me.Focused Then
                        ControlPaint.DrawFocusRectangle(
                        e.Graphics, rect, e.ForeColor, e.BackColor)
                    End If

                    '** put a tad of padding in for a nicer look
                    rect.X = rect.X + 1
                    rect.Y = rect.Y + 1

                    ' The row shows the designer site name, not the widget's text.
                    e.Graphics.DrawString(aItems.Site.Name, Me.Font,
                                          SystemBrushes.HighlightText, rect)
                Else
                    rect.X = rect.X + 1
                    rect.Y = rect.Y + 1

                    '** As above but the normal text colours
                    e.Graphics.DrawString(aItems.Site.Name, Me.Font,
                                          SystemBrushes.ControlText, rect)
                End If
            End If
        End If
    End Sub

End Class

''' <summary>
''' Same drawing as WidgetListBox for rows that are types, showing the type name; the type picker
''' dialog uses it.
''' </summary>
<System.ComponentModel.ToolboxItem(False)>
Friend NotInheritable Class TypeListBox
    Inherits System.Windows.Forms.ListBox

    Public Sub New()
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        AddHandler Me.DrawItem, AddressOf Me.DrawItemEventHandler

        Me.ItemHeight = 18
    End Sub

    Private Sub DrawItemEventHandler(
        ByVal sender As Object, ByVal e As DrawItemEventArgs)

        If (e.Index >= 0 And Not Me.DesignMode) Then

            Dim aItems As Type = TryCast(Me.Items(e.Index), Type)
            Dim tab As Integer = 3
            Dim imgNext As Bitmap

            If aItems IsNot Nothing Then

                Dim attrib As ToolboxBitmapAttribute() =
            DirectCast((aItems.GetCustomAttributes(
                GetType(ToolboxBitmapAttribute), False)), ToolboxBitmapAttribute())

                tab = 16

                If attrib.Length > 0 Then
                    ' The attribute resolves the bitmap against the type itself, since the item
                    ' here is already a Type.
                    imgNext = CType(attrib(0).GetImage(aItems), Bitmap)

                    e.Graphics.DrawImage(imgNext,
                                         e.Bounds.X + 2,
                                         e.Bounds.Y + 2, 16, 16)
                End If

                ' Text starts 2 pixels further in than in WidgetListBox, after the icon that ends
                ' at X+18.
                Dim rect As Rectangle =
                New Rectangle(e.Bounds.X + tab + 2,
                e.Bounds.Y + 1,
                e.Bounds.Width - (e.Bounds.X + tab + 2),
                e.Bounds.Height - 2)

                '** Create a solid brush of the current backcolour of item
                Using b As New SolidBrush(BackColor)
                    '** Flush the back so we clear the old paint
                    e.Graphics.FillRectangle(b, rect)
                End Using

                If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                    '** If selected then put a highlighted back
                    e.Graphics.FillRectangle(SystemBrushes.Highlight, rect)

                    '** Put a focus rectangle around the object if focused
                    If Me.Focused Then
                        ControlPaint.DrawFocusRectangle(
                        e.Graphics, rect, e.ForeColor, e.BackColor)
                    End If

                    '** put a tad of padding in for a nicer look
                    rect.X = rect.X + 1
                    rect.Y = rect.Y + 1

                    e.Graphics.DrawString(aItems.Name, Me.Font,
                                          SystemBrushes.HighlightText, rect)
                Else
                    rect.X = rect.X + 1
                    rect.Y = rect.Y + 1

                    '** As above but the normal text colours
                    e.Graphics.DrawString(aItems.Name, Me.Font,
                                          SystemBrushes.ControlText, rect)
                End If
            End If
        End If
    End Sub

End Class
