' Shows a vertical, scrollable column of RecentDocItem widgets, one for each entry of the assigned
' RecentDocumentsCollection, and re-raises an item's click as RecentDocumentClicked with that
' item's document. Assigning Documents, or any ListChanged from the collection, runs RenewList,
' which unhooks and removes the existing items and rebuilds them all. The inherited scroll buttons
' share the children list with the items, so GetContentWidgets filters them out wherever only
' items are wanted. Each button click steps the offset by 18 px through a ScrollAnimation, and
' UpdateScrollButtons shows each button only while there is more to reveal in its direction.
Imports System.Drawing
Imports Dalletro.Forms.Widgets.Rendering
Imports System.ComponentModel
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.ChildComponent

Namespace Widgets.Ribbon

Public Class RecentDocumentsList
    Inherits ScrollableStackLayoutContainer

    ''' <summary>
    ''' Going through the Documents property rather than the field hooks ListChanged on the new
    ''' collection and runs RenewList once, so the list starts empty but already follows the
    ''' collection.
    ''' </summary>
    Sub New()
        Me.oLayoutType = StackLayoutType.Vertical
        Me.Documents = New RecentDocumentsCollection
        Me.bShowBorder = False
        Me.oPreviousButton.ButtonType = GlyphButtonType.SmallUpArrow
        Me.oNextButton.ButtonType = GlyphButtonType.SmallDownArrow
    End Sub

    Public Event RecentDocumentClicked(ByVal oDoc As RecentDocument)

    ''' <summary>
    ''' Copies the children and drops the two scroll buttons, so the result holds only the document
    ''' items in the order they were added. Each call builds a new array, so callers can change
    ''' oChildren while they hold it.
    ''' </summary>
    Friend Function GetContentWidgets() As WidgetBase()
        Dim lst As New List(Of WidgetBase)
        lst.AddRange(Me.oChildren.ToArray)
        lst.Remove(Me.oNextButton)
        lst.Remove(Me.oPreviousButton)
        Return lst.ToArray
    End Function

    Private oDocuments As RecentDocumentsCollection
    Public Property Documents() As RecentDocumentsCollection
        Get
            Return Me.oDocuments
        End Get
        Set(ByVal value As RecentDocumentsCollection)
            ' The same instance is ignored, so reassigning the current collection neither rebuilds
            ' the items nor hooks ListChanged twice.
            If Me.oDocuments IsNot value Then

                If Me.oDocuments IsNot Nothing Then
                    ' Unhooking the old collection stops its later changes from rebuilding this
                    ' list.
                    RemoveHandler Me.oDocuments.ListChanged, AddressOf Me.OnListChanged
                End If

                Me.oDocuments = value

                If Me.oDocuments IsNot Nothing Then
                    AddHandler Me.oDocuments.ListChanged, AddressOf Me.OnListChanged
                End If

                ' Rebuilds on every real change, including a change to Nothing, which leaves the
                ' list with no items.
                Me.RenewList()
            End If
        End Set
    End Property

    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The cast holds because RenewList attaches this handler only to RecentDocItem instances.
        RaiseEvent RecentDocumentClicked(CType(sender, RecentDocItem).Document)
    End Sub

    Private Sub RenewList()
        ' Handlers are removed before the items leave oChildren, so a discarded item no longer
        ' reports to this list. The loop casts every child other than the two buttons to
        ' RecentDocItem.
        For Each item As RecentDocItem In Me.GetContentWidgets
            RemoveHandler item.Click, AddressOf Me.OnButtonClick
        Next
        ' The content widgets are fetched again for the removal; the scroll buttons stay in
        ' oChildren.
        Me.oChildren.RemoveRange(Me.GetContentWidgets)

        If Me.oDocuments IsNot Nothing Then
            For Each info As RecentDocument In Me.oDocuments
                Dim item As RecentDocItem = New RecentDocItem(info)
                Me.Add(item)
                AddHandler item.Click, AddressOf Me.OnButtonClick
            Next
        End If

    End Sub

    Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        Me.RenewList()
    End Sub

    Protected Overrides Sub UpdateScrollButtons()
        ' An offset of 0 means the list is at its top, so the previous (up) button appears only
        ' after scrolling down.
        Me.oPreviousButton.Visible = (Me.iYOffset <> 0)

        ' The next button stays visible while the last item's bottom is at or below the area's
        ' bottom. For example, in a 100 px list a last item ending at 100 keeps it visible and one
        ' ending at 99 hides it. An empty list always hides it.
        If Me.GetContentWidgets.Length = 0 OrElse Me.GetContentWidgets(Me.GetContentWidgets.Length - 1).Bounds.Bottom < Me.oScrollableAreaBounds.Bottom Then
            Me.oNextButton.Visible = False
        Else
            Me.oNextButton.Visible = True
        End If

    End Sub

    Protected Overrides Sub LayoutFixedWidgets(ByVal g As System.Drawing.Graphics)
        ' Both buttons are 8-pixel strips across the full width, one at the top and one at the
        ' bottom. The items scroll within the whole list, in its own coordinates.
        Me.oScrollableAreaBounds = New Rectangle(0, 0, Me.oBounds.Width, Me.oBounds.Height)
        Me.oNextButton.SetBoundsCore(0, Me.oBounds.Height - 8, Me.oBounds.Width, 8, BoundsSpecified.All)
        Me.oPreviousButton.SetBoundsCore(0, 0, Me.oBounds.Width, 8, BoundsSpecified.All)
    End Sub

    Protected Overrides Sub OnPrevious(ByVal sender As Object, ByVal e As EventArgs)
        Dim mgr As Animation.AnimationManager = ToolkitManager.GetInstance.Renderer.AnimationManager
        ' Animates from the current offset to offset + 18, so the items slide down by one 18 px
        ' step; the animation is handed to the renderer's shared animation manager instead of
        ' setting the offset here.
        Dim oAnimation As Animation.AnimationBase = New Animation.ScrollAnimation(Me, Me, Animation.AnimationEvent.ScrollDown, 3, Me.iYOffset, Me.iYOffset + 18)
        mgr.AddAnimation(oAnimation)
    End Sub

    Protected Overrides Sub OnNext(ByVal sender As Object, ByVal e As EventArgs)

        Dim mgr As Animation.AnimationManager = ToolkitManager.GetInstance.Renderer.AnimationManager
        ' The opposite step, to offset − 18, slides the items up by 18 px; UpdateScrollButtons
        ' hides this button once the last item's bottom rises above the area's bottom.
        Dim oAnimation As Animation.AnimationBase = New Animation.ScrollAnimation(Me, Me, Animation.AnimationEvent.ScrollUp, 3, Me.iYOffset, Me.iYOffset - 18)
        mgr.AddAnimation(oAnimation)

    End Sub

    Protected Overrides Function IsFullyVisible(ByVal oWidget As WidgetBase) As Boolean
        Return MyBase.IsFullyVisible(oWidget)
    End Function
End Class

End Namespace
