' Ribbon tab strip: a horizontal TabBar that keeps one RibbonTabButton per page of the page
' switcher, with the previous and next scroll buttons as the last two children. Page collection
' changes arrive through OnPagesChanged, which inserts, removes or rebuilds buttons unless
' SuspendPageSync has been called. The scroll buttons are placed, shown and animated only in
' Scroll sizing mode. Only in that mode do partly hidden tabs stop counting as fully visible; in
' the other modes every tab is painted and hit-tested.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets.Forms
Imports Dalletro.Forms.Widgets.Animation

Namespace Widgets.Ribbon

    Public Class RibbonTabBar
        Inherits TabBar

        ''' <summary>
        ''' Scroll turns on arrow placement, arrow visibility and the partial-visibility checks;
        ''' OnDrawForeground draws separators for Regular and any mode ordered after it.
        ''' </summary>
        Private eSizingMode As RibbonTabBarSizingMode = RibbonTabBarSizingMode.Regular
        ''' <summary>
        ''' While True, OnPagesChanged ignores page changes; it is set by SuspendPageSync and
        ''' cleared by ResumePageSync.
        ''' </summary>
        Private bIsUpdating As Boolean = False

#Region "Constructors"

        Public Sub New()
            oLayoutType = StackLayoutType.HorizontalLtoR
            bShowBorder = False

            ' Both scroll buttons start hidden; UpdateScrollButtons shows them only in Scroll
            ' mode.
            oNextButton.Visible = False
            oPreviousButton.Visible = False

            iItemSpacing = 4
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property SizingMode() As RibbonTabBarSizingMode
            Get
                Return eSizingMode
            End Get
        End Property

#End Region

#Region "Overrides"

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            If eSizingMode >= RibbonTabBarSizingMode.Regular Then
                Dim oCurrentItem As WidgetBase

                For Each oCurrentItem In GetTabButtons()
                    ' Child bounds are relative to the bar, so the bar's own Left and Top are
                    ' added; e.g. bar Left 10 and button Right 60 put the separator at x 69, the
                    ' button's last pixel column.
                    e.Graphics.DrawLine(Pens.DarkBlue, oBounds.Left + oCurrentItem.Bounds.Right - 1, oCurrentItem.Bounds.Top + oBounds.Top, oBounds.Left + oCurrentItem.Bounds.Right - 1, oBounds.Top + oCurrentItem.Bounds.Bottom - 1)
                Next
            End If
        End Sub

        Protected Overrides Sub OnPrevious(ByVal sender As Object, ByVal e As EventArgs)
            ' Scrolls only when some tab lies before the first fully visible one; the animation
            ' moves the offset from iXOffset to iXOffset + 30, shifting content 30 pixels to the
            ' right.
            Dim oItem As WidgetBase = GetFirstInvisibleWidget()

            If Not oItem Is Nothing Then
                ToolkitManager.GetInstance().Renderer.AnimationManager.AddAnimation(New ScrollAnimation(Me, Me, AnimationEvent.ScrollLeft, 5, _
                    iXOffset, iXOffset + 30))
            End If
        End Sub

        Protected Overrides Sub OnNext(ByVal sender As Object, ByVal e As EventArgs)
            Dim oItem As WidgetBase = GetFirstVisibleWidget()
            Dim iDifference As Integer

            If Not oItem Is Nothing Then
                iDifference = 0 - (oItem.Bounds.Width - Math.Abs(iItemSpacing))
                ' Moves the offset 30 pixels the other way, from iXOffset to iXOffset - 30,
                ' whenever a fully visible tab exists.
                ToolkitManager.GetInstance().Renderer.AnimationManager.AddAnimation(New ScrollAnimation(Me, Me, AnimationEvent.ScrollRight, 5, _
                    iXOffset, iXOffset - 30))
            End If
        End Sub

        Protected Overrides Sub UpdateScrollButtons()
            If eSizingMode = RibbonTabBarSizingMode.Scroll Then
                If iXOffset >= 0 Then
                    oPreviousButton.Visible = False
                Else
                    oPreviousButton.Visible = True
                End If

                ' Content width is estimated as 30 pixels per tab button, the same as the
                ' animation step; e.g. 5 buttons and a 100-pixel area leave 50 pixels of overflow,
                ' so Next shows at offset -30 and hides from -50 on.
                If GetTabButtons().Length * 30 - oScrollableAreaBounds.Width > Math.Abs(iXOffset) Then
                    oNextButton.Visible = True
                Else
                    oNextButton.Visible = False
                End If
            Else
                oPreviousButton.Visible = False
                oNextButton.Visible = False
            End If
        End Sub

        Protected Overrides Sub LayoutFixedWidgets(ByVal g As Graphics)
            MyBase.LayoutFixedWidgets(g)

            If eSizingMode = RibbonTabBarSizingMode.Scroll Then
                ' In Scroll mode the arrows are 12 by 19 at y 2, with Previous at x 1 and Next 18
                ' pixels in from the right edge, replacing whatever the base layout chose.
                oNextButton.SetBoundsCore(oBounds.Width - 18, 2, 12, 19, BoundsSpecified.All)
                oPreviousButton.SetBoundsCore(1, 2, 12, 19, BoundsSpecified.All)
            End If
        End Sub

        Protected Overrides Function IsFullyVisible(ByVal oWidget As WidgetBase) As Boolean
            ' Outside Scroll mode every tab counts as fully visible, so the container never skips
            ' painting or hit-testing a tab that sticks out of the scrollable area.
            If eSizingMode <> RibbonTabBarSizingMode.Scroll Then
                Return True
            End If

            Return MyBase.IsFullyVisible(oWidget)
        End Function

        ''' <summary>
        ''' The flag is a single Boolean, so calls do not nest: the first ResumePageSync turns
        ''' syncing back on.
        ''' </summary>
        Friend Sub SuspendPageSync()
            bIsUpdating = True
        End Sub

        Friend Sub ResumePageSync()
            bIsUpdating = False
        End Sub

        Protected Overrides Sub OnPagesChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
            ' Prevent copying page twice.
            If bIsUpdating Then
                Return
            End If

            Select Case e.Action
                Case CollectionChangeAction.Add
                    ' Inserted two slots before the end so the new button lands ahead of the
                    ' previous and next buttons, which RefreshButtonCollection appends last.
                    oChildren.Insert(New RibbonTabButton(CType(e.Element, ITabPage)), oChildren.Count - 2)
                    Exit Select

                Case CollectionChangeAction.Remove
                    ' The children collection is indexed by the removed page; a Nothing result
                    ' means there is no button to remove.
                    Dim oTabButton As RibbonTabButton = oChildren(e.Element)

                    If Not oTabButton Is Nothing Then
                        Remove(oTabButton)
                    End If
                    Exit Select

                Case CollectionChangeAction.Refresh
                    RefreshButtonCollection()
                    Exit Select
            End Select
        End Sub

        Protected Overrides Sub RefreshButtonCollection()
            SuspendLayout()
            ' Clearing also drops the two scroll buttons, so they are re-added after the tab
            ' buttons to keep them as the last two children, which the Add case relies on.
            Children.Clear()

            Dim oTabButton As RibbonTabButton
            Dim oPage As ITabPage

            For Each oPage In oPageSwitcher.Children
                oTabButton = New RibbonTabButton(oPage)
                Me.Add(oTabButton)
            Next

            Add(oPreviousButton)
            Add(oNextButton)
            ResumeLayout()
        End Sub

#End Region

    End Class

End Namespace
