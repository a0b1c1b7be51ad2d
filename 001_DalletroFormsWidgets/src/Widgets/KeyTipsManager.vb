' Drives ribbon key tips: the manager is itself the list of tips its overlay form draws, and as a
' message filter it reads key presses while the ribbon's form has focus. Entering Ribbon mode
' loads tips for the application button, the quick access toolbar and the tab buttons, shows the
' overlay and installs the filter. Typing a tip's letter either activates its widget or opens a
' tab's tips, and when several tips share that letter it narrows them by a second letter. Arrow
' keys switch to a keyboard mode that cycles through the tab buttons, Escape steps back, and any
' mouse press ends key-tip mode and removes the filter.
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Namespace Widgets
  ''' <summary>
  ''' Holds one tip: the overlay draws Text at Bounds with Enabled passed to the renderer, and a
  ''' matching key press activates RelatedWidget.
  ''' </summary>
  Public Class KeyTip
    Private mBounds As Rectangle
    Public Property Bounds As Rectangle
      Get
        Return mBounds
      End Get
      Set(ByVal value As Rectangle)
        mBounds = value
      End Set
    End Property

    Private bWidgetIsEnabled As Boolean
    Public Property Enabled As Boolean
      Get
        Return bWidgetIsEnabled
      End Get
      Set(value As Boolean)
        bWidgetIsEnabled = value
      End Set
    End Property

    Private mText As String
    ''' <summary>
    ''' Obtient ou définit le texte de la cible de l'action.
    ''' </summary>
    Public Property Text As String
      Get
        Return mText
      End Get
      Set(ByVal value As String)
        mText = value
      End Set
    End Property

    Private mRelatedWidget As WidgetBase
    Public Property RelatedWidget As WidgetBase
      Get
        Return mRelatedWidget
      End Get
      Set(ByVal value As WidgetBase)
        mRelatedWidget = value
      End Set
    End Property

    Public Sub New(ByVal _Bounds As Rectangle, ByVal _Enabled As Boolean, ByVal _Text As String, ByVal _RelatedWidget As WidgetBase)
      mBounds = _Bounds
      bWidgetIsEnabled = _Enabled
      mText = _Text
      mRelatedWidget = _RelatedWidget
    End Sub
  End Class

  Public Class KeyTipManager
    Inherits List(Of KeyTip)
    Implements System.Windows.Forms.IMessageFilter

    Private mMode As KeyTipsMode = KeyTipsMode.None
    Public ReadOnly Property Mode As KeyTipsMode
      Get
        Return mMode
      End Get
    End Property

    Private mRibbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon
    Public Property Ribbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon
      Get
        Return mRibbon
      End Get
      Set(value As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
        mRibbon = value
      End Set
    End Property

    Private mTabButton As RibbonTabButton
    Private mForm As KeyTipsForm
    ''' <summary>
    ''' Tracks whether the filter is registered, so it is added and removed only once each.
    ''' </summary>
    Private mFilterActive As Boolean
    ''' <summary>
    ''' Holds the widgets that the arrow keys cycle through. It is filled only on entering Ribbon
    ''' mode, and Keyboard mode reuses it as left.
    ''' </summary>
    Private mNavigation As New List(Of WidgetBase)
    ''' <summary>
    ''' Holds the widget highlighted by arrow navigation. Its Selected flag is cleared before
    ''' another widget is selected.
    ''' </summary>
    Private mSelected As WidgetBase

    Private Sub SetMessageFilterActive(ByVal bActivate As Boolean)
      If bActivate Then
        If Not mFilterActive Then
          Application.AddMessageFilter(Me)
          mFilterActive = True
        End If
      Else
        If mFilterActive Then
          Application.RemoveMessageFilter(Me)
          mFilterActive = False
        End If
      End If
    End Sub

    Private Sub ShowKeyTipsForm()
      Dim pt As System.Drawing.Point
      Dim sz As System.Drawing.Size

      ' The overlay is created on first use and kept for later modes.
      If mForm Is Nothing Then
        mForm = New KeyTipsForm(Me)
      End If

      If mRibbon IsNot Nothing Then
        ' The overlay matches the ribbon's width, is 20 pixels taller and starts at the host
        ' surface origin in screen coordinates. Tip bounds are therefore drawn in that surface's
        ' coordinates.
        sz = New Size(mRibbon.Width, mRibbon.Height + 20)
        mForm.Size = sz
        If mRibbon.HostSurface IsNot Nothing Then
          pt = New Point(0, 0)
          mForm.Location = mRibbon.HostSurface.PointToScreen(pt)
          Win32.SetParent(mForm.Handle, IntPtr.Zero)
          Win32.ShowWindow(mForm.Handle, 1)
        End If
      End If
    End Sub

    Private Sub BuildNavigationList()
      ' Only Ribbon mode rebuilds the list: tab buttons in bar order, then the help button if it
      ' is enabled, then the application button. The selection starts at the active page's tab
      ' button.
      Select Case mMode
        Case KeyTipsMode.Ribbon
          mNavigation.Clear()

          For Each child As WidgetBase In mRibbon.TabBar.Children
            If TypeOf child Is RibbonTabButton Then
              mNavigation.Add(child)
            End If
          Next

          If mRibbon.HelpButton IsNot Nothing AndAlso mRibbon.HelpButton.Enabled Then
            mNavigation.Add(mRibbon.HelpButton)
          End If

          If mRibbon.AppButton IsNot Nothing Then
            mNavigation.Add(mRibbon.AppButton)
          End If

          mSelected = mRibbon.PageSwitcher.ActivePage.RelatedTabButton
      End Select
    End Sub

    Public Sub SetKeyTipMode(ByVal oMode As Dalletro.Forms.Widgets.Widgets.KeyTipsMode)
      ' Requesting the current mode again does nothing.
      If oMode = mMode Then Exit Sub
      Select Case oMode
        Case KeyTipsMode.None
          Clear()

          If mForm.Visible Then
            mForm.Hide()
          End If

          If mSelected IsNot Nothing Then ' laquelle précédament était selectionnée (sans quoi elle reptera en normal)
            mSelected.Selected = False
          End If

          RefreshForm()
          SetMessageFilterActive(False)

        Case KeyTipsMode.Ribbon
          LoadRibbonKeyTips(mRibbon)
          ShowKeyTipsForm()

          RefreshForm()
          SetMessageFilterActive(True)
        ' Keyboard mode hides the overlay but keeps the tip list, the filter and the navigation
        ' list as they were.
        Case KeyTipsMode.Keyboard
          If mForm.Visible Then
            mForm.Hide()
          End If
      End Select

      ' The mode is stored before BuildNavigationList is called, because that method switches on
      ' it.
      mMode = oMode

      BuildNavigationList()

      ' Leaving key-tip mode returns the last selected widget to its normal state.
      If oMode = KeyTipsMode.None Then
        If mSelected IsNot Nothing Then
          mSelected.State = WidgetState.Normal
        End If

      End If
    End Sub

    Private Sub LoadRibbonKeyTips(ByVal oRibbon As Dalletro.Forms.Widgets.Widgets.Ribbon.Ribbon)
      Clear()
      If oRibbon Is Nothing Then
        Exit Sub
      End If

      ' Only widgets with a non-empty quick access key get a tip. They are added in order:
      ' application button, quick access toolbar items, then tab buttons.
      If Not String.IsNullOrEmpty(oRibbon.AppButton.QuickAccessKey) Then
        Add(New KeyTip(oRibbon.AppButton.GetQuickAccessKeyBounds(), oRibbon.AppButton.Enabled, oRibbon.AppButton.QuickAccessKey, oRibbon.AppButton))
      End If

      For Each qatWidget As WidgetBase In oRibbon.Qat.Children
        If Not String.IsNullOrEmpty(qatWidget.QuickAccessKey) Then
          Add(New KeyTip(qatWidget.GetQuickAccessKeyBounds(), qatWidget.Enabled, qatWidget.QuickAccessKey, qatWidget))
        End If
      Next

      For Each tabWidget As WidgetBase In oRibbon.TabBar.GetTabButtons()
        If Not String.IsNullOrEmpty(tabWidget.QuickAccessKey) Then
          Add(New KeyTip(tabWidget.GetQuickAccessKeyBounds(), tabWidget.Enabled, tabWidget.QuickAccessKey, tabWidget))
        End If
      Next
    End Sub

    Private Sub LoadContainerKeyTips(ByVal oContainer As ContainerBase)
      Clear()

      AddContainerKeyTips(oContainer)
    End Sub

    Private Function AdjustKeyTipBounds(ByVal oBounds As Rectangle, ByVal oWidget As WidgetBase, ByVal oContainer As ContainerBase) As Rectangle
      Dim bounds As Rectangle = oBounds

      ' Only the vertical position changes, snapped to fixed rows according to the widget's
      ' key-tip position. Any other position keeps the widget's own bounds. Example: a top of 60
      ' and a height of 30 give a middle of 75, which lies between 70 and 100, so Y becomes 80.
      Select Case oWidget.GetKeyTipPosition()
        Case KeyTipPosition.C
          bounds.Y = 110
        Case KeyTipPosition.D
          bounds.Y = 133
        Case KeyTipPosition.DependingOfTheTop
          Dim t As Integer = CInt(oBounds.Top + oBounds.Height / 2)
          If t <= 70 Then
            bounds.Y = 50
          ElseIf t > 100 Then
            bounds.Y = 110
          Else
            bounds.Y = 80
          End If
      End Select

      Return bounds
    End Function

    Private Sub AddContainerKeyTips(ByVal oParent As ContainerBase)
      ' A ribbon group gets its own tip only while it is collapsed. Its children are still visited
      ' either way, because the recursion runs for every container.
      For Each child As WidgetBase In oParent.Children
        If Not String.IsNullOrEmpty(child.QuickAccessKey) Then
          If TypeOf child Is RibbonGroup Then
            If CType(child, RibbonGroup).DisplayMode = RibbonGroupDisplayMode.Collapsed Then
              Add(New KeyTip(AdjustKeyTipBounds(child.GetQuickAccessKeyBounds(), child, oParent), child.Enabled, child.QuickAccessKey, child))
            End If
          Else
            Add(New KeyTip(AdjustKeyTipBounds(child.GetQuickAccessKeyBounds(), child, oParent), child.Enabled, child.QuickAccessKey, child))
          End If
        End If

        Dim gr As ContainerBase = TryCast(child, ContainerBase)
        If gr IsNot Nothing Then
          AddContainerKeyTips(gr)
        End If
      Next
    End Sub

    Private Sub RefreshForm()
      If mForm IsNot Nothing AndAlso mForm.Visible Then
        mForm.UpdateContents()
      End If
    End Sub

    Private Sub SelectPrevious()
      ' Navigation wraps: from the first entry, Left selects the last one. Selecting a tab button
      ' also activates its page.
      Dim index As Integer = mNavigation.IndexOf(mSelected)
      Dim target As WidgetBase

      If index = 0 Then
        target = mNavigation(mNavigation.Count - 1)
      Else
        target = mNavigation(index - 1)
      End If

      mSelected.Selected = False
      target.Selected = True
      mSelected = target
      If TypeOf mSelected Is RibbonTabButton Then
        CType(mSelected, RibbonTabButton).TabPage.Activate()
      End If
    End Sub

    Private Sub SelectNext()
      Dim index As Integer = mNavigation.IndexOf(mSelected)
      Dim target As WidgetBase

      ' From the last entry, Right wraps back to the first one.
      If index = mNavigation.Count - 1 Then
        target = mNavigation(0)
      Else
        target = mNavigation(index + 1)
      End If

      mSelected.Selected = False
      target.Selected = True
      mSelected = target
      If TypeOf mSelected Is RibbonTabButton Then
        CType(mSelected, RibbonTabButton).TabPage.Activate()
      End If
    End Sub

    Private Function ProcessKey(ByRef oMsg As Message) As Boolean
      ' The current modifier keys are merged into the key, but each comparison masks with KeyCode,
      ' so modifiers do not change which branch runs.
      Dim key As Keys = CType(CInt(oMsg.WParam) Or CInt(Control.ModifierKeys), Keys)
      Dim o, x, y As WidgetBase
      Dim count As Integer
      Dim letter As Char

      ' From Ribbon or Keyboard mode, the arrow keys enter Keyboard mode, move the selection and
      ' swallow the message.
      If mMode = KeyTipsMode.Ribbon OrElse mMode = KeyTipsMode.Keyboard Then
        If (key And Keys.KeyCode) = Keys.Right Then
          SetKeyTipMode(Dalletro.Forms.Widgets.Widgets.KeyTipsMode.Keyboard)
          SelectNext()
          Return True
        ElseIf (key And Keys.KeyCode) = Keys.Left Then
          SetKeyTipMode(Dalletro.Forms.Widgets.Widgets.KeyTipsMode.Keyboard)
          SelectPrevious()
          Return True
        End If
      End If

      If mMode = KeyTipsMode.Keyboard Then
        ' Enter leaves key-tip mode first, so the overlay and the filter are gone before the
        ' selected widget acts.
        If (key And Keys.KeyCode) = Keys.Enter Then
          If mSelected IsNot Nothing Then
            mSelected.Selected = False
            SetKeyTipMode(Dalletro.Forms.Widgets.Widgets.KeyTipsMode.None)
            mSelected.QuickActivate()
          End If
        End If
      End If

      If (key And Keys.KeyCode) = Keys.Escape Then
        ' Escape steps to the mode with the next lower enum value and reloads what that mode
        ' shows. From Keyboard mode it exits key tips altogether. Escape is always swallowed.
        If mMode <> KeyTipsMode.None AndAlso mMode <> KeyTipsMode.Keyboard Then
          SetKeyTipMode(mMode - 1)
          Select Case mMode
            Case KeyTipsMode.Ribbon
              LoadRibbonKeyTips(mRibbon)
              RefreshForm()
            Case KeyTipsMode.None
              RefreshForm()
            Case KeyTipsMode.Tab
              If mRibbon.PageSwitcher IsNot Nothing AndAlso mRibbon.PageSwitcher.ActivePage IsNot Nothing Then
                LoadContainerKeyTips(CType(mRibbon.PageSwitcher.ActivePage, ContainerBase))
              End If
              RefreshForm()
          End Select
        End If

        If mMode = KeyTipsMode.Keyboard Then
          SetKeyTipMode(KeyTipsMode.None)
        End If

        Return True
      End If

      ' For WM_KEYDOWN, the virtual-key codes of A–Z and 0–9 equal their uppercase characters, so
      ' tips are matched against uppercase letters.
      letter = ChrW(oMsg.WParam.ToInt32)

      Select Case mMode
        Case KeyTipsMode.Ribbon
          count = CountKeyTips(letter)
          ' Only an unambiguous match acts in Ribbon mode. A tab button activates its page and
          ' shows that page's tips in Tab mode. Any other widget is activated and key-tip mode
          ' ends.
          If count = 1 Then
            o = FindKeyTip(letter).RelatedWidget

            If TypeOf o Is TabButton Then
              CType(o, RibbonTabButton).TabPage.Activate()

              o.Invalidate()
              LoadContainerKeyTips(CType(CType(o, TabButton).TabPage, ContainerBase))

              If mSelected IsNot Nothing Then
                mSelected.Selected = False
              End If

              SetKeyTipMode(KeyTipsMode.Tab)
              RefreshForm()

              Return True
            End If

            o.QuickActivate()
            SetKeyTipMode(KeyTipsMode.None)

            Return True
          End If
        Case KeyTipsMode.Tab
          count = CountKeyTips(letter)
          ' With no match the manager beeps and ends key-tip mode. With one match it activates the
          ' widget. With several it keeps only the tips starting with the letter and waits for a
          ' second letter.
          Select Case count
            Case 0
              Beep()
              SetKeyTipMode(KeyTipsMode.None)
              Clear()
              RefreshForm()
            Case 1
              x = FindKeyTip(letter).RelatedWidget
              x.QuickActivate()
              SetKeyTipMode(KeyTipsMode.None)
              RefreshForm()
              Return True
            Case Else
              FilterKeyTips(letter)
              SetKeyTipMode(KeyTipsMode.TabFiltered)
              RefreshForm()
              Return True
          End Select
        Case KeyTipsMode.TabFiltered
          count = CountKeyTips(letter)
          Select Case count
            Case 0
              Beep()
              SetKeyTipMode(KeyTipsMode.None)
              Clear()
              RefreshForm()
            Case 1
              y = FindKeyTip(letter).RelatedWidget
              y.QuickActivate()
              SetKeyTipMode(KeyTipsMode.None)
              RefreshForm()
              Return True
          End Select
      End Select

      Return False
    End Function

    Private Function FindKeyTip(ByVal oLetter As Object) As KeyTip
      Dim index As Integer
      ' In TabFiltered mode every remaining tip shares the first letter, so the second character
      ' is compared. Example: with tips FA and FB, typing F filters to both, and then B matches
      ' FB.
      index = If(mMode = KeyTipsMode.TabFiltered, 1, 0)

      For Each tip As KeyTip In Me
        If tip.Text(index) = oLetter Then
          Return tip
        End If
      Next

      Return Nothing
    End Function

    Private Sub FilterKeyTips(ByVal oLetter As Char)
      Dim matches As New List(Of KeyTip)

      For Each tip As KeyTip In Me
        If tip.Text(0) = oLetter Then
          matches.Add(tip)
        End If
      Next

      ' The list is replaced in place, so the overlay, which enumerates the manager, shows only
      ' the matches after a refresh.
      Clear()
      AddRange(matches)
    End Sub

    Private Function CountKeyTips(ByVal oLetter As Char) As Integer
      Dim index As Integer = If(mMode = KeyTipsMode.TabFiltered, 1, 0)
      Dim total As Integer

      total = 0
      For Each tip As KeyTip In Me
        If tip.Text(index) = oLetter Then
          total += 1
        End If
      Next

      Return total
    End Function

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
      Select Case m.Msg
        ' Keys are handled only while the ribbon's form is visible, enabled and contains focus.
        ' Otherwise they pass through untouched.
        Case &H104, &H100 ' WM_SYSKEYDOWN, WM_KEYDOWN
          If mRibbon IsNot Nothing Then
            If mRibbon.HostSurface IsNot Nothing Then
              Dim hostForm As Form = mRibbon.HostSurface.FindForm
              If hostForm IsNot Nothing AndAlso hostForm.Visible AndAlso hostForm.Enabled AndAlso hostForm.ContainsFocus Then
                Return ProcessKey(m)
              End If
            End If
          End If
        ' Any mouse press ends key-tip mode. Returning False still lets the click reach its
        ' target.
        Case &H201, &H204, &HA1, &HA4 ' WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_NCLBUTTONDOWN, WM_NCRBUTTONDOWN
          SetKeyTipMode(KeyTipsMode.None)
      End Select

      Return False
    End Function
  End Class
End Namespace
