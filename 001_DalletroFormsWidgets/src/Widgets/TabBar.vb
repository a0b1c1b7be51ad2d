' Shows one button per page of a page switcher container and lets the strip scroll horizontally
' when the buttons overflow, with fixed previous and next buttons pinned at the right. Setting
' PageSwitcher rebuilds the buttons and subscribes to the switcher's child collection, whose Add,
' Remove and Refresh notifications then patch or rebuild the button list. The children are kept in
' this order: page buttons first, then previous, then next. Insertion and the tab-button filter
' both depend on that order. Button style is read from an enclosing TabControl, and scrolling is
' animated except in design mode.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Widgets
Public Class TabBar
    Inherits ScrollableStackLayoutContainer

    Public Sub New()
        bShowBorder = False
    End Sub


    Protected oPageSwitcher As ContainerBase
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ButtonsStyle() As TabButtonStyle
        Get
            ' Without a TabControl parent the style is Square.
            If ParentContainer IsNot Nothing Then
                Dim Container As TabControl = TryCast(ParentContainer, TabControl)
                If Container IsNot Nothing Then
                    Return Container.ButtonsStyle
                End If
            End If
            Return TabButtonStyle.Square
        End Get
    End Property

    Public Property PageSwitcher() As ContainerBase
        Get
            Return oPageSwitcher
        End Get
        Set(ByVal value As ContainerBase)
            ' Detaching the old switcher first keeps its later collection changes from altering
            ' this bar's buttons.
            If oPageSwitcher IsNot Nothing Then
                RemoveHandler oPageSwitcher.Children.ContentChanged, AddressOf OnPagesChanged
            End If
            oPageSwitcher = value
            If oPageSwitcher IsNot Nothing Then
                ' The rebuild happens before subscribing, so the buttons match the new pages when
                ' notifications begin. Assigning Nothing only detaches and leaves the current
                ' buttons in place.
                RefreshButtonCollection()
                AddHandler oPageSwitcher.Children.ContentChanged, AddressOf OnPagesChanged
            End If
        End Set
    End Property
    ''' <summary>
    ''' Removing the previous and next buttons leaves only page buttons, in page order.
    ''' </summary>
    Friend Function GetTabButtons() As WidgetBase()
        Dim l As New List(Of WidgetBase)
        l.AddRange(oChildren.ToArray())
        l.Remove(oNextButton)
        l.Remove(oPreviousButton)
        Return l.ToArray()
    End Function


    Protected Friend Overrides Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
        Dim Widget As WidgetBase
        ' Walks children from last to first, so the previous and next buttons, added last, win
        ' over any tab beneath them. Only tabs fully in view, or fixed widgets, can be hit; a tab
        ' partly scrolled out of view is ignored and the point falls through to the bar itself.
        For i As Integer = Me.oChildren.Count - 1 To 0 Step -1
            Widget = oChildren(i)
            If Widget.GetHitTest(New Point(iX, iY)) AndAlso (IsFullyVisible(Widget) Or IsFixedWidget(Widget)) Then
                Dim CC As ContainerBase = TryCast(Widget, ContainerBase)
                If CC IsNot Nothing Then
                    ' Nested containers resolve the point to their own innermost child.
                    Return CC.GetWidgetAtInclude(iX, iY)
                End If
                Return Widget
            End If
        Next
        If BoundsInSurface.Contains(iX, iY) Then
            Return Me
        End If
        Return Nothing
    End Function

    Private Function _DesignMode() As Boolean
        If oSurface Is Nothing OrElse Not oSurface.InDesignMode Then
            Return False
        End If
        Return True
    End Function

    Protected Overrides Sub OnPrevious(ByVal sender As Object, ByVal e As EventArgs)

        Dim lXOffset As Integer

        Dim FirstInvisibleWidget As WidgetBase = GetFirstInvisibleWidget()
        If FirstInvisibleWidget IsNot Nothing Then
            ' The step is that widget's width less the spacing magnitude, so a 90-pixel tab with
            ' spacing 4 gives 86. OnPrevious adds this positive step to the offset, while OnNext
            ' subtracts a step of the same kind.
            lXOffset = FirstInvisibleWidget.Bounds.Width - Math.Abs(iItemSpacing)
            ' In design mode the offset is applied at once with ScrollH. Otherwise a
            ' ScrollAnimation runs from the current offset to the target.
            If _DesignMode() Then
                ScrollH(lXOffset)
            Else
                ToolkitManager.GetInstance().Renderer.AnimationManager.AddAnimation(New Animation.ScrollAnimation(Me, Me, _
                  Animation.AnimationEvent.ScrollLeft, 5, iXOffset, iXOffset + lXOffset))
            End If
        End If
    End Sub
    Protected Overrides Sub OnNext(ByVal sender As Object, ByVal e As EventArgs)
        Dim lXOffset As Integer
        Dim FirstVisibleWidget As WidgetBase = GetFirstVisibleWidget()
        If FirstVisibleWidget IsNot Nothing Then
            ' Mirror of OnPrevious, using the first visible widget and a negative step; a 90-pixel
            ' tab with spacing 4 gives -86.
            lXOffset = -(FirstVisibleWidget.Bounds.Width - Math.Abs(iItemSpacing))
            If _DesignMode() Then
                ScrollH(lXOffset)
            Else
                ToolkitManager.GetInstance().Renderer.AnimationManager.AddAnimation( _
                New Animation.ScrollAnimation(Me, Me, Animation.AnimationEvent.ScrollRight, 5, iXOffset, iXOffset + lXOffset))
            End If
        End If
    End Sub

    Friend Sub InvalidateButtonForPage(ByVal oPage As ITabPage)
        Dim btn As TabButton = GetButtonFromPage(oPage)
        If btn IsNot Nothing Then btn.Invalidate()
    End Sub
    ''' <summary>
    ''' Matches by reference on TabPage and returns Nothing when no button shows the page, which
    ''' InvalidateButtonForPage tolerates.
    ''' </summary>
    Protected Function GetButtonFromPage(ByVal oPage As ITabPage) As TabButton
        For Each Widget As WidgetBase In oChildren
            Dim btn As TabButton = TryCast(Widget, TabButton)
            If btn IsNot Nothing AndAlso btn.TabPage Is oPage Then
                Return btn
            End If
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        MyBase.OnDrawForeground(e)
        e.Renderer.DrawTabBarForeground(e.Graphics, Me)
    End Sub


    Protected Overridable Sub RefreshButtonCollection()
        ' Layout is suspended so the rebuild lays out once at ResumeLayout instead of after each
        ' Add.
        SuspendLayout()
        Children.Clear()
        ' Requires a non-null switcher; both callers only run once one is set.
        For Each Page As ITabPage In oPageSwitcher.Children
            Dim TB As New TabButton(Page)
            Add(TB)
        Next
        ' Navigation buttons go last, keeping the order that OnPagesChanged relies on.
        Add(oPreviousButton)
        Add(oNextButton)
        ResumeLayout()
    End Sub

    Protected Overridable Sub OnPagesChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        Select Case e.Action
            Case CollectionChangeAction.Add
                ' A new page's button is placed at Count - 2, ahead of the previous and next
                ' buttons at the tail.
                oChildren.Insert(New TabButton(CType(e.Element, ITabPage)), oChildren.Count - 2)
            Case CollectionChangeAction.Remove
                ' For removal, the element is read as a child index, and the child at that index
                ' is cast to a TabButton.
                Dim TB As TabButton = CType(oChildren.Item(CInt(e.Element)), TabButton)
                If TB IsNot Nothing Then
                    Remove(TB)
                End If
            Case CollectionChangeAction.Refresh
                RefreshButtonCollection()
        End Select
    End Sub

    Protected Overrides Sub LayoutFixedWidgets(ByVal g As System.Drawing.Graphics)
        ' Both 17-pixel squares sit 2 pixels from the top at the right edge. With a bar width of
        ' 200, the next button starts at x 182 and the previous button at x 167.
        oNextButton.SetBoundsCore(oBounds.Width - 18, 2, 17, 17, BoundsSpecified.All)
        oPreviousButton.SetBoundsCore(oBounds.Width - 33, 2, 17, 17, BoundsSpecified.All)
    End Sub
End Class

End Namespace
