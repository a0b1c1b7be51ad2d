' Lays out and drives the ribbon bar docked at the top of a form: an application button, a
' quick-access toolbar with its options button, caption buttons, a tab bar, a help button and the
' page switcher that holds the pages. Only the three caption buttons are created and owned here,
' and they forward their clicks to the parent form given through SetForm; the other parts are
' assigned through properties. Display mode and toolbar position together set the height in
' ChangeHeight, which then relays out. While the ribbon is minimized, ShowRibbonPopup moves all
' pages into a second switcher shown in a popup, and closing that popup moves them back.
Imports System.Windows.Forms

Imports System.Drawing
Imports Dalletro.Common.Win32
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Rendering
Imports Dalletro.Forms.DalletroForm
Imports Dalletro.Forms.ChildComponent
Imports System.ComponentModel.Design

Imports System.ComponentModel

Namespace Widgets.Ribbon

<Widget(True)> _
<Designer(GetType(RibbonDesigner))> _
Public Class Ribbon
    Inherits ContainerBase

    ''' <summary>
    ''' The caption buttons start hidden; InternalLayout shows them only for a skinned parent form.
    ''' They are the only children this class adds itself, because the property setters store
    ''' references without adding them.
    ''' </summary>
    Sub New()
        Me.oDock = DockStyle.Top

        Me.oMinimizeButton = New CaptionButton(TitleBarButtonType.Minimize)
        Me.oMaximizeButton = New CaptionButton(TitleBarButtonType.Maximize)
        Me.oCloseButton = New CaptionButton(TitleBarButtonType.Close)

        Me.oMinimizeButton.Visible = False
        Me.oMaximizeButton.Visible = False
        Me.oCloseButton.Visible = False
        Me.oCloseButton.ShowBorder = True

        Me.oChildren.AddRange(New WidgetBase() {Me.oMinimizeButton, Me.oMaximizeButton, Me.oCloseButton})

        AddHandler Me.oMaximizeButton.Click, AddressOf Me.OnCaptionButtonClick
        AddHandler Me.oMinimizeButton.Click, AddressOf Me.OnCaptionButtonClick
        AddHandler Me.oCloseButton.Click, AddressOf Me.OnCaptionButtonClick

        Me.oKeyTipManager.Ribbon = Me
    End Sub

    ''' <summary>
    ''' Switches key tips to ribbon mode and selects the active page's tab. It needs PageSwitcher to
    ''' be set and to have an active page with a related tab button.
    ''' </summary>
    Friend Sub ShowKeyTips()
        Me.oKeyTipManager.SetKeyTipMode(KeyTipsMode.Ribbon)
        Me.oPageSwitcher.ActivePage.RelatedTabButton.Selected = True
    End Sub

    ''' <summary>
    ''' Returns the caption-text area computed by the last InternalLayout; it is an empty rectangle
    ''' until the first layout.
    ''' </summary>
    Friend Function GetCachedBounds() As Rectangle
        Return Me.oCachedBounds
    End Function

    Private Sub OnHelpButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent HelpButtonClicked()
    End Sub

    ''' <summary>
    ''' Heights are 52 when minimized and 140 when regular, each plus 25 when the toolbar sits
    ''' below; for example, regular with the toolbar below gives 165.
    ''' </summary>
    Private Sub ChangeHeight()
        Dim lHeight As Integer

        ' The 25 px matches the strip that InternalLayout reserves at the bottom for a toolbar
        ' placed below.
        Dim iYOfs As Object = IIf(Me.oQat.Position = QatPosition.Below, 25, 0)

        Select Case Me.oDisplayMode
            Case RibbonDisplayMode.Minimized
                lHeight = 52 + iYOfs
            Case RibbonDisplayMode.Regular
                lHeight = 140 + iYOfs
        End Select

        ' Only a real change sets Height, raises HeightChanged and relays out, so repeated calls
        ' with an unchanged mode do nothing visible.
        If lHeight <> Me.Height Then
            Me.Height = lHeight
            RaiseEvent HeightChanged()
            Me.Layout()
        End If
    End Sub

    Public Event HeightChanged()
    Public Event HelpButtonClicked()

    Private oHelpButton As ToolBarButton
    Public Property HelpButton() As ToolBarButton
        Get
            Return Me.oHelpButton
        End Get
        Set(ByVal value As ToolBarButton)
            ' Moves the click hook from the old button to the new one, so only the assigned button
            ' raises HelpButtonClicked; Layout then places it in the tab row.
            If Me.oHelpButton IsNot value Then
                If Me.oHelpButton IsNot Nothing Then
                    RemoveHandler Me.oHelpButton.Click, AddressOf Me.OnHelpButtonClick
                End If
                Me.oHelpButton = value
                If Me.oHelpButton IsNot Nothing Then
                    AddHandler Me.oHelpButton.Click, AddressOf Me.OnHelpButtonClick
                End If
                Me.Layout()
            End If
        End Set
    End Property

    Private oQat As QAT
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property QatPosition() As QatPosition
        Get
            ' Reads through to the toolbar, so Qat must be assigned before this property is used.
            Return Me.oQat.Position
        End Get
        Set(ByVal value As QatPosition)
            If Me.oQat.Position <> value Then
                Me.oQat.Position = value
                ' Moving the toolbar adds or removes its 25 px strip, so the height and then the
                ' layout are recomputed.
                Me.ChangeHeight()
            End If
        End Set
    End Property

    Friend Function GetDisplayMode() As RibbonDisplayMode
        Return Me.oDisplayMode
    End Function
    ''' <summary>
    ''' RibbonActionMenuItem calls this to toggle minimizing; RenewSizeMode then hides or shows the
    ''' pages and resizes.
    ''' </summary>
    Friend Sub SetDisplayMode(ByVal oNewMode As RibbonDisplayMode)
        If Me.oDisplayMode <> oNewMode Then
            Me.oDisplayMode = oNewMode
            RenewSizeMode()
        End If
    End Sub

    Private oParentForm As DalletroForm.DalletroForm
    Friend Function GetForm() As DalletroForm.DalletroForm
        Return Me.oParentForm
    End Function
    Friend Sub SetForm(ByVal uForm As DalletroForm.DalletroForm)
        Me.oParentForm = uForm
    End Sub

    Private bFormActive As Boolean = True
    Private oCachedBounds As Rectangle
    Private oAppButton As ApplicationButton
    Public Property IsFormActive() As Boolean
        Get
            Return Me.bFormActive
        End Get
        Set(ByVal value As Boolean)
            ' Losing activation always ends key-tip mode, but the stored flag changes only for a
            ' skinned parent form; without one, the getter keeps returning its initial True.
            If Me.bFormActive <> value Then
                If Me.oKeyTipManager.Mode <> KeyTipsMode.None AndAlso value = False Then
                    Me.oKeyTipManager.SetKeyTipMode(KeyTipsMode.None)
                End If

                If Me.oParentForm IsNot Nothing AndAlso Me.oParentForm.UseSkin Then
                    Me.bFormActive = value
                    Me.Invalidate()
                End If
            End If
        End Set
    End Property

    Private oMinimizeButton, oMaximizeButton, oCloseButton As CaptionButton

    <Category("Layout")> _
    <DefaultValue(GetType(DockStyle), "Top")> _
    Public Overrides Property Dock() As System.Windows.Forms.DockStyle
        Get
            Return Me.oDock
        End Get
        Set(ByVal value As System.Windows.Forms.DockStyle)
            ' A changed dock asks the containing widget, if there is one, to relay out; the ribbon
            ' does not relay itself out here.
            If Me.oDock <> value Then
                Me.oDock = value
                If Me.oContainer IsNot Nothing Then
                    Me.oContainer.Layout()
                End If

            End If
        End Set
    End Property

    Private oQatOptionsButton As QATOptionsButton
    ''' <summary>
    ''' Only stored here; InternalLayout places it right after the toolbar.
    ''' </summary>
    Public Property QatOptionButton() As QATOptionsButton
        Get
            Return Me.oQatOptionsButton
        End Get
        Set(ByVal value As QATOptionsButton)
            If Me.oQatOptionsButton IsNot value Then
                Me.oQatOptionsButton = value

            End If
        End Set
    End Property

    Public Property AppButton() As ApplicationButton
        Get
            Return Me.oAppButton
        End Get
        Set(ByVal value As ApplicationButton)
            If Me.oAppButton IsNot value Then
                Me.oAppButton = value
            End If
        End Set
    End Property

    Public Property Qat() As QAT
        Get
            Return Me.oQat
        End Get
        Set(ByVal value As QAT)
            If Me.oAppButton IsNot value Then
                Me.oQat = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the tab button of the page being left is invalidated here.
    ''' </summary>
    Protected Sub OnActivePageChanged(ByVal oOldPage As ITabPage, ByVal oNewPage As ITabPage)
        Me.oRibbonTabBar.InvalidateButtonForPage(oOldPage)
    End Sub
    Private oPageSwitcher As RibbonPageSwitcher
    Public Property PageSwitcher() As RibbonPageSwitcher
        Get
            Return Me.oPageSwitcher
        End Get
        Set(ByVal value As RibbonPageSwitcher)
            ' Unlike the other setters, this one also runs for the same instance; it unhooks and
            ' then rehooks ActivePageChanged, so the handler stays attached exactly once.
            If Me.oPageSwitcher IsNot Nothing Then
                RemoveHandler Me.oPageSwitcher.ActivePageChanged, AddressOf Me.OnActivePageChanged
            End If

            Me.oPageSwitcher = value

            If value IsNot Nothing Then
                AddHandler Me.oPageSwitcher.ActivePageChanged, AddressOf Me.OnActivePageChanged

                ' Links the switcher to the tab bar when one exists; the TabBar setter does the
                ' same, so either assignment order links them.
                If Me.oRibbonTabBar IsNot Nothing Then
                    Me.oRibbonTabBar.PageSwitcher = Me.oPageSwitcher
                End If
            End If
        End Set
    End Property

    Private oRibbonTabBar As RibbonTabBar

    Public Property TabBar() As RibbonTabBar
        Get
            Return Me.oRibbonTabBar
        End Get
        Set(ByVal value As RibbonTabBar)
            If Me.oRibbonTabBar IsNot value Then
                Me.oRibbonTabBar = value
                If Me.oRibbonTabBar IsNot Nothing AndAlso Me.oPageSwitcher IsNot Nothing Then
                    Me.oRibbonTabBar.PageSwitcher = Me.oPageSwitcher
                End If
            End If
        End Set
    End Property

    Private oKeyTipManager As KeyTipManager = New KeyTipManager

    Private oDisplayMode As RibbonDisplayMode = RibbonDisplayMode.Regular

    ''' <summary>
    ''' Minimized hides the inline pages. Regular shows them and hides any popup still showing from
    ''' the minimized state. Both paths end in ChangeHeight.
    ''' </summary>
    Private Sub RenewSizeMode()
        Select Case Me.oDisplayMode
            Case RibbonDisplayMode.Minimized
                Me.oPageSwitcher.Visible = False
            Case RibbonDisplayMode.Regular
                Me.oPageSwitcher.Visible = True

                If Me.oPopupSurface IsNot Nothing AndAlso Me.oPopupSurface.IsShown Then
                    Me.oPopupSurface.HidePopup()
                End If
        End Select

        Me.ChangeHeight()
    End Sub

    Private oPopupSurface As PopupHostSurface
    Private oPopupPageSwitcher As RibbonPageSwitcher
    ''' <summary>
    ''' If the popup is already showing, only the page changes. Otherwise every page moves from the
    ''' inline switcher into the popup's own switcher, which is created once and marked for popup
    ''' use, and tab-bar page sync is suspended around the move.
    ''' </summary>
    Friend Sub ShowRibbonPopup(ByVal oPage As ITabPage)
        If Me.oPopupSurface IsNot Nothing AndAlso Me.oPopupSurface.IsShown Then
            Me.oPopupPageSwitcher.ActivatePage(CType(oPage, RibbonGroupContainer))
        Else

            If Me.oPopupPageSwitcher Is Nothing Then
                Me.oPopupPageSwitcher = New RibbonPageSwitcher
                Me.oPopupPageSwitcher.SetIsForPopup(True)
            End If

            Me.oRibbonTabBar.SuspendPageSync()

            ' The pages are copied to an array before the source list is cleared on the next line.
            Me.oPopupPageSwitcher.Children.AddRange(Me.oPageSwitcher.Children.ToArray)
            Me.oPageSwitcher.Children.Clear()

            Me.oRibbonTabBar.ResumePageSync()

            ' The cast means only RibbonGroupContainer pages can be activated this way.
            Me.oPopupPageSwitcher.ActivatePage(CType(oPage, RibbonGroupContainer))

            ' The surface and its Closing hook are created once and reused for later popups.
            If Me.oPopupSurface Is Nothing Then
                Me.oPopupSurface = New PopupHostSurface(Me.oPopupPageSwitcher)
                Me.oPopupSurface.ResizeType = PopupResizeType.None
                Me.oPopupSurface.ShowBorder = False
                AddHandler Me.oPopupSurface.Closing, AddressOf Me.OnPopupClosed
            End If

            Dim rec As Rectangle = Me.BoundsInSurface

            ' With the toolbar below, the popup starts above that 25 px strip. For example, a 165
            ' px ribbon at Y 0 with zero margins gives a bottom of 140 and the popup at 138 in
            ' surface coordinates, which are then converted to screen coordinates.
            If Me.oQat.Position = QatPosition.Below Then
                Dim lHeight As Integer = rec.Height
                rec = New Rectangle(rec.X, rec.Y, rec.Width, lHeight - 25)
            End If

            ' The popup takes the ribbon's width and a fixed 90 px height, the same height the
            ' inline page switcher gets in a 140 px ribbon (140 − 50).
            Me.oPopupSurface.Size = New Size(Me.Width, 90)
            Me.oPopupSurface.Location = Me.oSurface.PointToScreen(New Point(rec.Left + Me.oMargin.Left, rec.Bottom - Me.oMargin.Bottom - 2))

            ' The mode is set directly instead of through SetDisplayMode, so no resize happens;
            ' OnPopupClosed returns it to Minimized.
            Me.oDisplayMode = RibbonDisplayMode.Popup

            Me.oPopupSurface.ShowAnimated(PopupAnimationEffect.FadeIn, False, IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Skipped in design mode. It drops from Popup back to Minimized, but a mode already set to
    ''' Regular by RenewSizeMode is kept. It then returns every page to the inline switcher under
    ''' the same sync suspension.
    ''' </summary>
    Private Sub OnPopupClosed(ByVal sender As Object, ByVal e As EventArgs)
        If Me.DesignMode = False Then
            If Me.oDisplayMode = RibbonDisplayMode.Popup Then
                Me.oDisplayMode = RibbonDisplayMode.Minimized
            End If

            Me.oRibbonTabBar.SuspendPageSync()

            Me.oPageSwitcher.Children.AddRange(Me.oPopupPageSwitcher.Children.ToArray)
            Me.oPopupPageSwitcher.Children.Clear()

            Me.oRibbonTabBar.ResumePageSync()
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens without a parent form. The maximize button's current type chooses between
    ''' Restore and Maximize, and InternalLayout sets that type from the form's window state.
    ''' </summary>
    Private Sub OnCaptionButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        If Me.oParentForm IsNot Nothing Then
            If sender Is Me.oCloseButton Then
                Me.oParentForm.PerformCaptionAction(CaptionButtonAction.Close)
            End If

            If sender Is Me.oMaximizeButton Then
                If Me.oMaximizeButton.ButtonType = TitleBarButtonType.Restore Then
                    Me.oParentForm.PerformCaptionAction(CaptionButtonAction.Restore)
                Else
                    Me.oParentForm.PerformCaptionAction(CaptionButtonAction.Maximize)
                End If

            End If

            If sender Is Me.oMinimizeButton Then
                Me.oParentForm.PerformCaptionAction(CaptionButtonAction.Minimize)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A point on the tab bar resolves to the ribbon itself instead of to a tab. Other points
    ''' inside the ribbon go to the base lookup, and points outside return Nothing.
    ''' </summary>
    Protected Friend Overrides Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
        If Me.BoundsInSurface.Contains(iX, iY) Then
            If Me.oRibbonTabBar IsNot Nothing Then
                If Me.oRibbonTabBar.BoundsInSurface.Contains(New Point(iX, iY)) Then
                    Return Me
                End If
            End If

            Return MyBase.GetWidgetAtInclude(iX, iY)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Every point except those on the application button counts as caption; oAppButton must be
    ''' set.
    ''' </summary>
    Public Function IsPointInCaption(ByVal oPt As Point) As Boolean
        If Me.oAppButton.Bounds.Contains(oPt) Then
            Return False
        End If

        Return True
    End Function

    Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(200, 140)
        End Get
    End Property

    ''' <summary>
    ''' Points below the 25 px title row always count as chrome. Inside the row, only the
    ''' application button, the caption buttons, the toolbar and its options button do. For example,
    ''' (300, 10) on bare caption text returns False, while (300, 30) returns True.
    ''' </summary>
    Friend Function IsPointOnChrome(ByVal oPt As Point) As Boolean
        If oPt.Y < 25 Then
            If Me.oAppButton.Bounds.Contains(oPt) Then Return True

            If Me.oMinimizeButton.Bounds.Contains(oPt) Then Return True

            If Me.oMaximizeButton.Bounds.Contains(oPt) Then Return True

            If Me.oCloseButton.Bounds.Contains(oPt) Then Return True

            If Me.oQat IsNot Nothing Then
                If Me.oQat.Bounds.Contains(oPt) Then Return True
            End If

            If Me.oQatOptionsButton IsNot Nothing Then
                If Me.oQatOptionsButton.Bounds.Contains(oPt) Then Return True
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Title row (0 to 25): application button, toolbar and its options button from the left,
    ''' caption buttons from the right when a skinned form integrates the ribbon, and the caption
    ''' text between them (the cached bounds). Tab row (25 to 48): tabs after the application
    ''' button, help button at the right. The pages fill the rest, less the bottom strip of a
    ''' toolbar below. A 731 px ribbon gives a 656 px tab bar and a 727x90 page switcher.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        ' Runs first because every part below is placed from oBounds.
        CalculateBounds()
        Dim iLeft As Integer = 0
        Dim iRight As Integer = Me.oBounds.Width
        Dim iQatBelow As Integer = 0

        If Me.oAppButton IsNot Nothing Then
            ' The button is 43x43 at (2, 2) and spans both the title and tab rows, so the caption
            ' text starts at 45 when there is no toolbar in the title bar.
            Me.oAppButton.SetBoundsCore(2, 2, 43, 43, BoundsSpecified.All)
            iLeft = Me.oAppButton.Bounds.Right
        End If

        If Me.oQat IsNot Nothing Then
            ' The toolbar's width depends on its height, so the height is set first.
            Dim oQatPos As Point = New Point(iLeft, 1)
            If Me.oQat.Position = QatPosition.Below Then
                iQatBelow = 25
                ' A toolbar below is pinned 24 px above the bottom at X 2, and iLeft keeps the
                ' application button's right edge for the caption text.
                oQatPos = New Point(2, Me.oBounds.Height - 24)
            End If
            Me.oQat.SetBoundsCore(oQatPos.X, oQatPos.Y, Me.oQat.Width, 22, BoundsSpecified.All)
            Me.oQat.SetBoundsCore(oQatPos.X, oQatPos.Y, Me.oQat.GetPreferedSize(g).Width, 22, BoundsSpecified.All)
            If Me.oQatOptionsButton IsNot Nothing Then
                Me.oQatOptionsButton.SetBoundsCore(Me.oQat.Bounds.Right, oQatPos.Y + 1, 11, 20, BoundsSpecified.All)
                ' With the toolbar in the title bar, the caption text starts after the options
                ' button, or after the toolbar when there is no options button.
                If iQatBelow = 0 Then iLeft = Me.oQatOptionsButton.Bounds.Right
            ElseIf iQatBelow = 0 Then
                iLeft = Me.oQat.Bounds.Right
            End If
        End If

        ' The caption buttons stand in for the form's own when a skinned form integrates the
        ' ribbon; Maximize turns into Restore while the form is maximized.
        Dim bCaption As Boolean = Me.oParentForm IsNot Nothing AndAlso Me.oParentForm.UseSkin
        ' i counts 3, 2, 1, so the buttons land 69, 46 and 23 px from the right edge, 21 px wide
        ' with 2 px gaps; for example, a width of 731 puts Minimize at 662 and Close at 708.
        Dim i As Integer = 3
        For Each oButton As CaptionButton In New CaptionButton() {Me.oMinimizeButton, Me.oMaximizeButton, Me.oCloseButton}
            oButton.Visible = bCaption
            oButton.SetBoundsCore(Me.oBounds.Width - 23 * i, 2, 21, 21, BoundsSpecified.All)
            i -= 1
        Next
        If bCaption Then
            iRight = Me.oMinimizeButton.Bounds.Left
            Me.oMaximizeButton.ButtonType = CType(IIf(Me.oParentForm.WindowState = FormWindowState.Maximized, TitleBarButtonType.Restore, TitleBarButtonType.Maximize), TitleBarButtonType)
        End If
        ' The caption-text area lies between the left parts and the right buttons, clamped to zero
        ' width when they overlap.
        Me.oCachedBounds = New Rectangle(iLeft, 0, Math.Max(iRight - iLeft, 0), 25)

        If Me.oHelpButton IsNot Nothing Then
            Me.oHelpButton.SetBoundsCore(Me.oBounds.Width - 24, 27, 20, 20, BoundsSpecified.All)
        End If
        If Me.oRibbonTabBar IsNot Nothing Then
            ' The tab bar starts at 50, right of the application button, and ends 25 px short of
            ' the right edge, which leaves the help button at width − 24 clear of it.
            Me.oRibbonTabBar.SetBoundsCore(50, 25, Math.Max(Me.oBounds.Width - 75, 0), 23, BoundsSpecified.All)
        End If
        If Me.oPageSwitcher IsNot Nothing Then
            Me.oPageSwitcher.SetBoundsCore(2, 48, Math.Max(Me.oBounds.Width - 4, 0), Math.Max(Me.oBounds.Height - 50 - iQatBelow, 0), BoundsSpecified.All)
        End If
    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)

        e.Renderer.DrawRibbonBackground(e.Graphics, Me)

        If Me.oQat IsNot Nothing AndAlso Me.oQat.Position = QatPosition.Below Then
            ' Paints the strip for a toolbar below over the bottom 25 px, the same strip that
            ' InternalLayout leaves out of the pages.
            e.Renderer.DrawQatBelowBackground(e.Graphics, New Rectangle(1, Me.Height - 25, Me.Width - 1, 23))
        End If
    End Sub

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

    End Sub

    Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Any click on the ribbon ends key-tip mode before the base handling runs.
        Me.oKeyTipManager.SetKeyTipMode(KeyTipsMode.None)
        MyBase.OnMouseDown(e)
    End Sub

End Class

End Namespace
