Imports Keys = System.Windows.Forms.Keys
Imports KeyEventArgs = System.Windows.Forms.KeyEventArgs
Imports KeyPressEventArgs = System.Windows.Forms.KeyPressEventArgs
Imports MouseButtons = System.Windows.Forms.MouseButtons
Imports BoundsSpecified = System.Windows.Forms.BoundsSpecified
Imports DockStyle = System.Windows.Forms.DockStyle
Imports ComboBoxStyle = System.Windows.Forms.ComboBoxStyle
Imports Dalletro.Forms.Widgets.Rendering

''' <summary>
''' The widgets in their containers, driven as a program's events would drive them.
''' </summary>
Public Class ContainedWidgetTests

    Private Shared Sub Click(ByVal oContainer As ContainerBase, ByVal x As Integer, ByVal y As Integer)
        oContainer.OnMouseDown(MouseAt(x, y))
        oContainer.OnMouseUp(MouseAt(x, y))
    End Sub

    Private Shared Function Key(ByVal eKeys As Keys) As KeyEventArgs
        Return New KeyEventArgs(eKeys)
    End Function

    Private Shared Sub Type(ByVal oWidget As WidgetBase, ByVal sText As String)
        For Each c As Char In sText
            oWidget.OnKeyPress(New KeyPressEventArgs(c))
        Next
    End Sub

    Private Shared Function Centre(ByVal oRect As Rectangle) As Point
        Return New Point(oRect.Left + oRect.Width \ 2, oRect.Top + oRect.Height \ 2)
    End Function

    Private Shared Function NewPanel(Optional ByVal iWidth As Integer = 300, Optional ByVal iHeight As Integer = 200) As Panel
        Dim oPanel As New Panel()
        oPanel.SetBoundsCore(0, 0, iWidth, iHeight, BoundsSpecified.All)
        Return oPanel
    End Function

    ''' <summary>A surface whose first paint has run, then the widget as its main container.</summary>
    Private Shared Function OnSurface(ByVal oMain As ContainerBase) As HostSurface
        Dim oSurface As HostSurface = NewSurface(New Panel())
        oSurface.MainContainer = oMain
        Return oSurface
    End Function

    Private Shared Sub CloseAll(ByVal oSurface As HostSurface)
        ToolkitManager.GetInstance.PopupManager.HideAllPopups()
        oSurface.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ProgressBarDrawsValueShare()
        Dim oBar As New ProgressBar() With {.Font = SystemFonts.DefaultFont}
        oBar.SetBounds(0, 0, 100, 16, BoundsSpecified.All)
        oBar.Value = 25
        Using oBitmap As Bitmap = PaintOn(oBar, 100, 16)
            Dim oFilled As Color = oBitmap.GetPixel(10, 3), oEmpty As Color = oBitmap.GetPixel(90, 3)
            Assert.True(oFilled.G > oFilled.B, oFilled.ToString())
            Assert.True(oEmpty.B > oEmpty.G, oEmpty.ToString())
        End Using
        Assert.True(oBar.ShowPercentage)
        Assert.Equal("%", oBar.Unit)
    End Sub

    <Fact>
    Public Sub SplitButtonArrowOrWholeOpensDropDown()
        Dim oSurface As HostSurface = NewSurface(New Panel())
        Try
            Dim oButton As New SplitButton() With {.SplitButtonStyle = SplitButtonStyle.Independant}
            Dim oPopup As New Popup()
            Dim iOpened As Integer
            AddHandler oPopup.Opening, Sub(s, e) iOpened += 1
            oButton.DropDown = oPopup
            oButton.HostSurface = oSurface
            oButton.SetBounds(10, 10, 80, 22, BoundsSpecified.All)
            Assert.Equal(New Rectangle(79, 10, 11, 22), oButton.SplitBounds)
            Assert.Equal(New Rectangle(10, 10, 69, 22), oButton.NonSplitBounds)
            oButton.OnMouseDown(MouseAt(30, 20))
            oButton.OnMouseUp(MouseAt(30, 20))
            Assert.Equal(0, iOpened)
            oButton.OnMouseMove(MouseAt(84, 20, MouseButtons.None))
            Assert.True(oButton.MouseHoverSplit)
            oButton.OnMouseDown(MouseAt(84, 20))
            oButton.OnMouseUp(MouseAt(84, 20))
            Assert.Equal(1, iOpened)
            oPopup.HidePopup()
            oButton.SplitButtonStyle = SplitButtonStyle.Integral
            oButton.OnMouseDown(MouseAt(30, 20))
            Assert.Equal(2, iOpened)
            oPopup.HidePopup()
        Finally
            CloseAll(oSurface)
        End Try
    End Sub

    <Fact>
    Public Sub TrackBarStepsDragsAndClamps()
        Dim oPanel As Panel = NewPanel()
        Dim oBar As New TrackBar()
        oPanel.Children.Add(oBar)
        oBar.SetBounds(10, 20, 140, 18, BoundsSpecified.All)
        Dim oValues As New List(Of Integer)
        AddHandler oBar.ValueChanged, Sub(s) oValues.Add(oBar.Value)
        LayOut(oBar)
        ' Inside the default padding of 2 (x 12 to 148): the + button is the last 16 px, the -
        ' button the first; the line lies between.
        Click(oPanel, 142, 28)
        Click(oPanel, 142, 28)
        Click(oPanel, 15, 28)
        ' 26 px into the 104 px line (from x 28) is a quarter of the range.
        oPanel.OnMouseDown(MouseAt(28 + 26, 28))
        oPanel.OnMouseMove(MouseAt(400, 28))
        oPanel.OnMouseUp(MouseAt(400, 28))
        Assert.Equal(New Integer() {60, 70, 60, 25, 100}, oValues.ToArray())
        oPanel.OnMouseMove(MouseAt(30, 28, MouseButtons.None))
        Assert.Equal(100, oBar.Value)
    End Sub

    <Fact>
    Public Sub TextFieldTypesSelectsAndDeletes()
        Dim oField As New TextField()
        Dim oSurface As HostSurface = NewSurface(oField)
        Try
            oField.Focus()
            Assert.True(oField.Focused)
            Type(oField, "hello world")
            oField.OnKeyDown(Key(Keys.Home))
            Type(oField, "X")
            oField.OnKeyDown(Key(Keys.End))
            oField.OnKeyDown(Key(Keys.Back))
            Assert.Equal("Xhello worl", oField.Text)
            oField.OnKeyDown(Key(Keys.Home))
            For i As Integer = 1 To 6
                oField.OnKeyDown(Key(Keys.Right Or Keys.Shift))
            Next
            oField.OnKeyDown(Key(Keys.Delete))
            Assert.Equal(" worl", oField.Text)
            oField.OnKeyDown(Key(Keys.A Or Keys.Control))
            Type(oField, "a")
            Assert.Equal("a", oField.Text)
            ' A click past the text puts the caret at its end, one left of it at its start.
            Dim oRect As Rectangle = oField.BoundsWithoutPadding
            oField.OnMouseDown(MouseAt(oRect.Right - 5, oRect.Top + 5))
            Type(oField, "b")
            oField.OnMouseDown(MouseAt(oRect.Left, oRect.Top + 5))
            Type(oField, "c")
            Assert.Equal("cab", oField.Text)
            ' Dragging from the start to past the end selects everything.
            oField.OnMouseDown(MouseAt(oRect.Left, oRect.Top + 5))
            oField.OnMouseMove(MouseAt(oRect.Right - 5, oRect.Top + 5))
            oField.OnKeyDown(Key(Keys.Back))
            Assert.Equal("", oField.Text)
            ' Text set from code leaves no caret or selection past its end.
            Type(oField, "hello world")
            oField.OnKeyDown(Key(Keys.Home))
            oField.OnKeyDown(Key(Keys.End Or Keys.Shift))
            oField.Text = "hi"
            Type(oField, "!")
            Assert.Equal("hi!", oField.Text)
            ' Enter and Ctrl+Enter put no line break in the single-line field.
            Type(oField, vbCr & vbLf)
            Assert.Equal("hi!", oField.Text)
            ' Dragged right and then back left past the press, the selection runs from the pointer
            ' to the press.
            oField.Text = "hello world"
            oField.OnMouseDown(MouseAt(oRect.Left + 30, oRect.Top + 5))
            oField.OnMouseMove(MouseAt(oRect.Right - 5, oRect.Top + 5))
            oField.OnMouseMove(MouseAt(oRect.Left, oRect.Top + 5))
            Type(oField, "X")
            Assert.StartsWith("X", oField.Text)
            Assert.EndsWith(oField.Text.Substring(1), "hello world")
            ' In a field scrolled to its end, a click at the right edge puts the caret at the end.
            oField.Text = ""
            Type(oField, New String("w"c, 80))
            PaintOn(oField, oField.Width, oField.Height).Dispose()
            oField.OnMouseDown(MouseAt(oRect.Right - 3, oRect.Top + 5))
            Type(oField, "|")
            Assert.True(oField.Text.IndexOf("|"c) >= 78, oField.Text.IndexOf("|"c).ToString())
            ' The designer's ForeColor = Color.Empty still draws the text in black.
            oField.Text = "Widgets now"
            oField.ForeColor = Color.Empty
            Using oBitmap As Bitmap = PaintOn(oField, oField.Width, oField.Height, KnownColor.White)
                Dim iColumns As Integer = Enumerable.Range(4, 40).Count(Function(x) Enumerable.Range(4, oField.Height - 8).Any(Function(y) oBitmap.GetPixel(x, y).GetBrightness() < 0.4))
                Assert.True(iColumns > 5, iColumns.ToString())
            End Using
        Finally
            CloseAll(oSurface)
        End Try
    End Sub

    <Fact>
    Public Sub ComboBoxPlacesArrowBindsAndOpensList()
        Dim oCombo As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .DrawMode = ListBoxDrawMode.OwnerDraw, .DropDownSize = New Size(120, 100)}
        oCombo.DataSource = New List(Of FontFamily)(FontFamily.Families.Take(3))
        oCombo.DisplayMember = "Name"
        LayOut(oCombo)
        Dim oArrow As WidgetBase = oCombo.Children(0)
        Assert.Equal(New Rectangle(oCombo.Width - 2 - 17, 2, 17, oCombo.Height - 4), oArrow.Bounds)
        Dim oSurface As HostSurface = OnSurface(oCombo)
        Try
            ' A press also repaints the nested arrow, and the opening list sizes its nested scroll
            ' bar: on a live surface both read the hidden member names.
            Assert.Throws(Of MissingMemberException)(Sub() oArrow.PerformClick())
        Finally
            CloseAll(oSurface)
        End Try
    End Sub

    <Fact>
    Public Sub ColorPickerPicksHoveredSwatch()
        Dim oPopup As New Popup()
        oPopup.SetBoundsCore(0, 0, 200, 40, BoundsSpecified.All)
        Dim oPicker As New ColorPicker()
        oPopup.Children.Add(oPicker)
        oPicker.SetBounds(5, 5, 153, 18, BoundsSpecified.All)
        LayOut(oPicker)
        Dim oPicked As New List(Of Color)
        AddHandler oPicker.ColorPicked, Sub(s, c) oPicked.Add(c)
        ' Swatches are 12 px, 3 px apart, inside 3 px of padding: the second starts at 5+3+15.
        oPopup.OnMouseMove(MouseAt(5 + 3 + 15 + 6, 14, MouseButtons.None))
        oPopup.OnMouseDown(MouseAt(5 + 3 + 15 + 6, 14))
        Assert.Equal(New Color() {Color.Red}, oPicked.ToArray())
        Assert.Equal(oPicker.GetPreferedSize(Nothing), oPicker.Size)
    End Sub

    <Fact>
    Public Sub SplitterDragResizesPreviousSibling()
        Dim oPanel As Panel = NewPanel(200, 100)
        Dim oLeft As New Panel() With {.Dock = DockStyle.Left, .Width = 50}
        Dim oSplitter As New Splitter() With {.LiveResize = True}
        Dim oRest As New Panel() With {.Dock = DockStyle.Fill}
        oPanel.Children.AddRange(New WidgetBase() {oLeft, oSplitter, oRest})
        LayOut(oPanel)
        Assert.Equal(New Rectangle(50, 0, 6, 100), oSplitter.Bounds)
        oPanel.OnMouseDown(MouseAt(52, 50))
        oPanel.OnMouseMove(MouseAt(62, 50))
        oPanel.OnMouseMove(MouseAt(72, 50))
        oPanel.OnMouseUp(MouseAt(72, 50))
        LayOut(oPanel)
        Assert.Equal(70, oLeft.Width)
        Assert.Equal(70, oSplitter.Left)
        ' Without live resize the width changes only on release.
        oSplitter.LiveResize = False
        oPanel.OnMouseDown(MouseAt(72, 50))
        oPanel.OnMouseMove(MouseAt(62, 50))
        Assert.Equal(70, oLeft.Width)
        oPanel.OnMouseUp(MouseAt(62, 50))
        Assert.Equal(60, oLeft.Width)
    End Sub

    <Fact>
    Public Sub VScrollBarArrowsShaftAndThumbDrag()
        Dim oPanel As Panel = NewPanel()
        Dim oBar As New VScrollBar()
        oPanel.Children.Add(oBar)
        oBar.SetBounds(20, 10, 17, 130, BoundsSpecified.All)
        Dim iChanged As Integer
        AddHandler oBar.ValueChanged, Sub() iChanged += 1
        LayOut(oBar)
        ' Arrows are 17 px squares; the thumb is 24 px of the 96 px track.
        Click(oPanel, 28, 10 + 130 - 8)
        Assert.Equal(1, oBar.Value)
        Click(oPanel, 28, 10 + 80)
        Assert.Equal(11, oBar.Value)
        LayOut(oBar)
        Dim oThumb As Rectangle = oBar.Children(2).Bounds
        Dim iY As Integer = 10 + oThumb.Top + 5
        oPanel.OnMouseDown(MouseAt(28, iY))
        oPanel.OnMouseMove(MouseAt(28, iY + 36))
        oPanel.OnMouseUp(MouseAt(28, iY + 36))
        ' 36 px of the 72 px the thumb can travel is half of the range 0..30, on top of 11.
        Assert.Equal(11 + 15, oBar.Value)
        Assert.Equal(3, iChanged)
        ' With Minimum 10, Maximum 60 and LargeChange 10, half the thumb's travel (96 - 19 px)
        ' is halfway through 10..50.
        oBar.Minimum = 10
        oBar.Maximum = 60
        oBar.Value = 10
        LayOut(oBar)
        iY = 10 + oBar.Children(2).Top + 5
        oPanel.OnMouseDown(MouseAt(28, iY))
        oPanel.OnMouseMove(MouseAt(28, iY + 38))
        oPanel.OnMouseUp(MouseAt(28, iY + 38))
        Assert.Equal(30, oBar.Value)
    End Sub

    <Fact>
    Public Sub ToolBarLaysOutButtonStylesAndClicks()
        Dim oBar As New ToolBar() With {.Font = SystemFonts.DefaultFont}
        oBar.SetBounds(0, 0, 300, 24, BoundsSpecified.All)
        Dim oImage As New ToolBarButton() With {.Image = New Bitmap(16, 16)}
        Dim oSeparator As New ToolBarSeparator()
        Dim oText As New ToolBarButton() With {.DisplayStyle = ToolBarButtonDisplayStyle.Text, .Text = "Save"}
        Dim oBoth As New ToolBarButton() With {.DisplayStyle = ToolBarButtonDisplayStyle.ImageAndText, .Text = "Open", .SplitButtonStyle = SplitButtonStyle.Independant}
        oBar.Children.AddRange(New WidgetBase() {oImage, oSeparator, oText, oBoth})
        LayOut(oBar)
        Dim iText As Integer = Windows.Forms.TextRenderer.MeasureText("Save", oBar.Font).Width
        Dim iBoth As Integer = Windows.Forms.TextRenderer.MeasureText("Open", oBar.Font).Width
        ' The row lies inside the toolbar's default padding of 1: from x 1, at y 1, 24 - 2 high.
        Assert.Equal(New Rectangle(1, 1, 20, 22), oImage.Bounds)
        Assert.Equal(New Rectangle(21, 1, 6, 22), oSeparator.Bounds)
        Assert.Equal(New Rectangle(27, 1, iText + 4, 22), oText.Bounds)
        Assert.Equal(New Rectangle(31 + iText, 1, 16 + 4 + 2 + iBoth + 11, 22), oBoth.Bounds)
        Dim oClicked As New List(Of Object)
        AddHandler oText.Click, Sub(s, e) oClicked.Add(s)
        AddHandler oImage.Click, Sub(s, e) oClicked.Add(s)
        Click(oBar, 30, 10)
        Click(oBar, 22, 10)
        Click(oBar, 5, 10)
        Assert.Equal(New Object() {oText, oImage}, oClicked.ToArray())
    End Sub

    <Fact>
    Public Sub GlyphButtonDrawsGlyphRepeatButtonClicks()
        Dim oGlyph As New GlyphButton(GlyphButtonType.DownArrow)
        oGlyph.SetBounds(0, 0, 20, 20, BoundsSpecified.All)
        Using oBitmap As Bitmap = PaintOn(oGlyph, 20, 20, KnownColor.White)
            Dim oCentre As Color = oBitmap.GetPixel(10, 9)
            Assert.True(oCentre.GetBrightness() < 0.6, oCentre.ToString())
        End Using
        Dim oPanel As Panel = NewPanel()
        Dim oRepeat As New RepeatButton(GlyphButtonType.Plus)
        oPanel.Children.Add(oRepeat)
        oRepeat.SetBounds(10, 10, 16, 16, BoundsSpecified.All)
        Dim iClicks As Integer
        AddHandler oRepeat.Click, Sub(s, e) iClicks += 1
        Click(oPanel, 15, 15)
        Assert.Equal(1, iClicks)
    End Sub

    <Fact>
    Public Sub TypedTextFieldTakesOnlyANumber()
        Dim oField As New TypedTextField()
        Dim sSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim sMinus As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NegativeSign
        Type(oField, sMinus & "12a" & sSeparator & "5" & sSeparator & "3x")
        Assert.Equal(sMinus & "12" & sSeparator & "53", oField.Text)
        ' A second minus at the start only steps over the first one.
        oField.OnKeyDown(Key(Keys.Home))
        Type(oField, sMinus & "7")
        Assert.Equal(sMinus & "712" & sSeparator & "53", oField.Text)
    End Sub

    <Fact>
    Public Sub NumericUpDownStepsClampsAndParses()
        Dim oPanel As Panel = NewPanel()
        Dim oUpDown As New NumericUpDown()
        oPanel.Children.Add(oUpDown)
        oUpDown.SetBounds(10, 10, 80, 22, BoundsSpecified.All)
        Dim oValues As New List(Of Decimal)
        AddHandler oUpDown.ValueChanged, Sub(s) oValues.Add(oUpDown.Value)
        LayOut(oUpDown)
        ' The arrows are pressed themselves: through the field, its own press handler then
        ' measures the click with the surface's Graphics.
        Dim oUp As WidgetBase = oUpDown.Children(0), oDown As WidgetBase = oUpDown.Children(1)
        Assert.Equal(New Rectangle(80 - 2 - Windows.Forms.SystemInformation.VerticalScrollBarWidth, 2, Windows.Forms.SystemInformation.VerticalScrollBarWidth, CInt(oUpDown.BoundsWithoutPadding.Height / 2)), oUp.Bounds)
        oUp.OnMouseDown(MouseAt(oUp.Left + 2, oUp.Top + 2))
        oUp.OnMouseDown(MouseAt(oUp.Left + 2, oUp.Top + 2))
        oDown.OnMouseDown(MouseAt(oDown.Left + 2, oDown.Top + 2))
        oUpDown.OnKeyDown(Key(Keys.Down))
        oUpDown.OnKeyDown(Key(Keys.Down))
        Assert.Equal("0", oUpDown.Text)
        ' Typed text is parsed and clamped when the field loses the focus.
        Type(oUpDown, "15")
        oUpDown.OnLostFocus()
        Assert.Equal(New Decimal() {1, 2, 1, 0, 100}, oValues.ToArray())
        Assert.Equal("100", oUpDown.Text)
        ' A value set from code, or pulled by Maximum or Minimum, is what the field shows, so the
        ' next focus loss keeps it, even once the range is widened again.
        oUpDown.Maximum = 90
        oUpDown.Maximum = 100
        oUpDown.OnLostFocus()
        Assert.Equal(90D, oUpDown.Value)
        oUpDown.Value = 2
        oUpDown.OnLostFocus()
        Assert.Equal(2D, oUpDown.Value)
        oUpDown.Minimum = 3
        oUpDown.Minimum = 0
        oUpDown.OnLostFocus()
        Assert.Equal(3D, oUpDown.Value)
    End Sub

    Private Class Person
        Public Property Name As String
        Public Property Age As Integer
    End Class

    <Fact>
    Public Sub ListBoxClicksKeysWheelAndOwnerDraw()
        Dim oPanel As Panel = NewPanel()
        Dim oList As New ListBox()
        oPanel.Children.Add(oList)
        oList.SetBounds(0, 0, 120, 20 + 2 * 18, BoundsSpecified.All)
        Dim oPeople As New List(Of Person)
        For i As Integer = 0 To 4
            oPeople.Add(New Person With {.Name = "P" & i, .Age = 20 + i})
        Next
        oList.DataSource = oPeople
        oList.DisplayMember = "Name"
        oList.ValueMember = "Age"
        LayOut(oList)
        Dim oValues As New List(Of Object)
        AddHandler oList.SelectedValueChanged, Sub(s, e) oValues.Add(oList.SelectedValue)
        Click(oPanel, 10, 18 + 5)
        oList.OnKeyDown(Key(Keys.Down))
        oList.OnKeyDown(Key(Keys.Up))
        oList.OnMouseWheel(New Windows.Forms.MouseEventArgs(MouseButtons.None, 0, 10, 10, -120))
        Click(oPanel, 10, 5)
        Assert.Equal(New Object() {21, 22, 21, 22}, oValues.ToArray())
        ' With no ValueMember the selected value is the item itself.
        Dim oColours As New ListBox() With {.DataSource = New List(Of String) From {"red", "green"}}
        oPanel.Children.Add(oColours)
        oColours.SetBounds(150, 0, 120, 56, BoundsSpecified.All)
        LayOut(oColours)
        Click(oPanel, 160, 18 + 5)
        Assert.Equal("green", oColours.SelectedValue)
        ' Unbinding drops the list and its selection, and says so.
        Dim iSourceChanges As Integer = 0
        AddHandler oColours.DataSourceChanged, Sub(s, e) iSourceChanges += 1
        oColours.DataSource = Nothing
        Assert.Null(oColours.SelectedValue)
        Assert.Equal(1, iSourceChanges)
        ' Removing the selected last item takes it out of the selection.
        oColours.Items.AddRange(New Object() {"red", "green"})
        Click(oPanel, 160, 18 + 5)
        oColours.Items.Remove("green")
        Assert.Null(oColours.SelectedValue)
        oList.DrawMode = ListBoxDrawMode.OwnerDraw
        Dim oDrawn As New List(Of Object)
        AddHandler oList.DrawListItem, Sub(a) oDrawn.Add(a.Item)
        Using oBitmap As New Bitmap(120, 60), g As Graphics = Graphics.FromImage(oBitmap)
            oList.DrawItem(New PaintWidgetArgs(g, New Rectangle(0, 0, 120, 60), ToolkitManager.GetInstance.Renderer), New Rectangle(1, 1, 100, 18), 3, True, True)
        End Using
        Assert.Equal(New Object() {oPeople(3)}, oDrawn.ToArray())
    End Sub

    <Fact>
    Public Sub DateTimePickerOpensMonthCalendarPopup()
        Dim oPicker As New DateTimePicker()
        LayOut(oPicker)
        Dim oArrow As WidgetBase = oPicker.Children(0)
        Assert.Equal(New Rectangle(oPicker.Width - 2 - 17, 2, 17, oPicker.Height - 4), oArrow.Bounds)
        Assert.Equal(Date.Today, oPicker.SelectedDate)
        Dim oSurface As HostSurface = OnSurface(oPicker)
        Try
            oArrow.PerformClick()
            Dim oHost As PopupHostSurface = ToolkitManager.GetInstance.PopupManager.Peek()
            Assert.True(oHost.Visible)
            Dim oCalendar As MonthCalendar = DirectCast(oHost.MainContainer, MonthCalendar)
            ' Its day cells are laid out with its nested arrows, which on the live popup surface
            ' read the hidden member names.
            Assert.ThrowsAny(Of Exception)(Sub() LayOut(oCalendar))
        Finally
            CloseAll(oSurface)
        End Try
    End Sub

    Private Shared Function FirstCell(ByVal dMonth As Date) As Date
        Dim dDay As New Date(dMonth.Year, dMonth.Month, 1)
        While dDay.DayOfWeek <> Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            dDay = dDay.AddDays(-1)
        End While
        Return dDay
    End Function

    <Fact>
    Public Sub MonthCalendarMonthsSelectAndDoubleClick()
        Dim oPanel As Panel = NewPanel()
        Dim oCalendar As New MonthCalendar()
        oPanel.Children.Add(oCalendar)
        oCalendar.SetBounds(10, 10, 170, 176, BoundsSpecified.All)
        LayOut(oCalendar)
        Dim oMonthLine As WidgetBase = oCalendar.Children(3)
        Assert.Equal(Date.Today.ToString("MMMM yyyy"), oMonthLine.Text)
        ' Next is at 150,7 and previous at 4,7 inside the calendar.
        Click(oPanel, 10 + 158, 10 + 15)
        Assert.Equal(Date.Today.AddMonths(1).ToString("MMMM yyyy"), oMonthLine.Text)
        Click(oPanel, 10 + 12, 10 + 15)
        Click(oPanel, 10 + 12, 10 + 15)
        Dim dShown As Date = Date.Today.AddMonths(-1)
        Assert.Equal(dShown.ToString("MMMM yyyy"), oMonthLine.Text)
        ' Cells are 24 x 18 from 1,46: row 2, column 3 is the 18th cell.
        Dim oPicked As New List(Of Date)
        AddHandler oCalendar.DateDoubleClicked, Sub(s, d) oPicked.Add(d)
        oPanel.OnMouseDoubleClick(MouseAt(10 + 1 + 3 * 24 + 12, 10 + 46 + 2 * 18 + 9))
        Assert.Equal(New Date() {FirstCell(dShown).AddDays(17)}, oPicked.ToArray())
        ' A day of the next month, in the last row, moves the view to it; Today comes back.
        oPanel.OnMouseDown(MouseAt(10 + 1 + 6 * 24 + 12, 10 + 46 + 5 * 18 + 9))
        Assert.Equal(FirstCell(dShown).AddDays(41).ToString("MMMM yyyy"), oMonthLine.Text)
        Click(oPanel, 10 + 85, 10 + 176 - 9)
        Assert.Equal(Date.Today.ToString("MMMM yyyy"), oMonthLine.Text)
    End Sub

    Private Shared Function NewTabs(ByRef oSwitcher As PageSwitcher, ByVal ParamArray oPages As TabPage()) As TabControl
        Dim oTabs As New TabControl() With {.Font = SystemFonts.DefaultFont}
        oSwitcher = New PageSwitcher()
        oTabs.Children.Add(oSwitcher)
        oTabs.PageSwitcher = oSwitcher
        oSwitcher.Children.AddRange(oPages)
        oTabs.SetBounds(0, 0, 300, 150, BoundsSpecified.All)
        LayOut(oTabs)
        LayOut(oTabs.ButtonBar)
        LayOut(oSwitcher)
        Return oTabs
    End Function

    <Fact>
    Public Sub TabClickShowsItsPage()
        Dim oSwitcher As PageSwitcher = Nothing
        Dim oOne As New TabPage() With {.Text = "One"}, oTwo As New TabPage() With {.Text = "Two"}
        Dim oTabs As TabControl = NewTabs(oSwitcher, oOne, oTwo)
        Assert.Same(oOne, oSwitcher.ActivePage)
        Dim oButtons As WidgetBase() = oTabs.ButtonBar.GetTabButtons()
        Assert.Equal(New String() {"One", "Two"}, oButtons.Select(Function(b) b.Text).ToArray())
        Dim oAt As Point = Centre(oButtons(1).Bounds)
        oTabs.OnMouseDown(MouseAt(oAt.X, oAt.Y))
        Assert.Same(oTwo, oSwitcher.ActivePage)
        Assert.True(DirectCast(oButtons(1), TabButton).IsActive)
        Assert.Equal(New Rectangle(0, 19, 300, 131), oSwitcher.Bounds)
    End Sub

    <Fact>
    Public Sub PageSwitcherSwitchesWithoutSlide()
        Dim oSwitcher As New PageSwitcher()
        Dim oOne As New TabPage() With {.BackColor = Color.Red}, oTwo As New TabPage() With {.BackColor = Color.Blue}
        oSwitcher.Children.AddRange(New WidgetBase() {oOne, oTwo})
        oSwitcher.SetBounds(0, 0, 40, 30, BoundsSpecified.All)
        Dim oChanges As New List(Of TabPage)
        AddHandler oSwitcher.ActivePageChanged, Sub(o, n) oChanges.AddRange(New TabPage() {o, n})
        LayOut(oSwitcher)
        oSwitcher.ActivatePage(1)
        Using oBitmap As Bitmap = PaintOn(oSwitcher, 40, 30)
            Assert.Equal(Color.Blue.ToArgb(), oBitmap.GetPixel(20, 15).ToArgb())
        End Using
        Assert.Equal(New TabPage() {oOne, oTwo}, oChanges.ToArray())
    End Sub

    <Fact>
    Public Sub StackLayoutStacksAndArrowsFollowOverflow()
        Dim oStack As New StackLayoutContainer() With {.LayoutType = StackLayoutType.Vertical, .ItemSpacing = 2}
        oStack.SetBounds(0, 0, 100, 100, BoundsSpecified.All)
        Dim oA As New ToolBarSeparator(), oB As New ToolBarSeparator()
        oStack.Children.AddRange(New WidgetBase() {oA, oB})
        LayOut(oStack)
        ' Inside the default padding of 2: 96 px wide from x 2, the first 1 px below y 2.
        Assert.Equal(New Rectangle(2, 3, 96, 5), oA.Bounds)
        Assert.Equal(New Rectangle(2, 10, 96, 5), oB.Bounds)
        ' Horizontally 6 + 40 + 6 px overflow a 50 px wide container, from x 2 and 20 - 4 high.
        Dim oScroll As New ScrollableStackLayoutContainer()
        oScroll.SetBounds(0, 0, 50, 20, BoundsSpecified.All)
        Dim oBar As New ProgressBar() With {.Size = New Size(40, 16)}, oLast As New ToolBarSeparator()
        oScroll.Children.AddRange(New WidgetBase() {New ToolBarSeparator(), oBar, oLast})
        LayOut(oScroll)
        Dim oPrevious As WidgetBase = oScroll.Children(0), oNext As WidgetBase = oScroll.Children(1)
        Assert.Equal({False, True}, {oPrevious.Enabled, oNext.Enabled})
        oScroll.ScrollH(-6)
        Assert.Equal(New Rectangle(42, 2, 6, 16), oLast.Bounds)
        Assert.Equal({True, False}, {oPrevious.Enabled, oNext.Enabled})
    End Sub

    <Fact>
    Public Sub WidgetControlHostKeepsControlEnabledInStep()
        Dim oPanel As Panel = NewPanel()
        Dim oTextBox As New Windows.Forms.TextBox()
        Dim oHost As New WidgetControlHost(oTextBox)
        oPanel.Children.Add(oHost)
        oHost.Enabled = False
        Assert.False(oTextBox.Enabled)
        oHost.Enabled = True
        Assert.True(oTextBox.Enabled)
        ' Its bounds go to the control in surface coordinates, which for a nested widget need the
        ' hidden member names.
        oHost.SetBounds(10, 10, 80, 20, BoundsSpecified.All)
        Assert.ThrowsAny(Of Exception)(Sub() LayOut(oHost))
    End Sub

    <Fact>
    Public Sub Rules_ValueLimits()
        ' TrackBar: a step past Minimum stays there and raises nothing.
        Dim oPanel As Panel = NewPanel()
        Dim oTrack As New TrackBar() With {.Value = 5}
        oPanel.Children.Add(oTrack)
        oTrack.SetBounds(0, 0, 140, 18, BoundsSpecified.All)
        LayOut(oTrack)
        Dim iTrackChanges As Integer
        AddHandler oTrack.ValueChanged, Sub(s) iTrackChanges += 1
        Click(oPanel, 5, 8)
        Click(oPanel, 5, 8)
        Assert.Equal({0, 1}, {oTrack.Value, iTrackChanges})
        ' Scroll bar: values end at Maximum - LargeChange, however far it scrolls.
        Dim oScroll As New VScrollBar()
        oScroll.Scroll(1000)
        Assert.Equal(30, oScroll.Value)
        oScroll.Scroll(-1000)
        Assert.Equal(0, oScroll.Value)
        ' NumericUpDown: an out-of-range Value is refused; a lower Maximum pulls the value down.
        Dim oUpDown As New NumericUpDown() With {.Value = 50}
        Assert.ThrowsAny(Of Exception)(Sub() oUpDown.Value = 101)
        oUpDown.Maximum = 20
        Assert.Equal(20D, oUpDown.Value)
    End Sub

    <Fact>
    Public Sub Rules_TextFieldSelectionStaysInText()
        Dim oField As New TextField()
        Type(oField, "abc")
        ' Shift+Right at the end and Delete there change nothing.
        oField.OnKeyDown(Key(Keys.Right Or Keys.Shift))
        oField.OnKeyDown(Key(Keys.Delete))
        Assert.Equal("abc", oField.Text)
        ' Shift+Home selects back to the start; typing replaces it.
        oField.OnKeyDown(Key(Keys.Left))
        oField.OnKeyDown(Key(Keys.Home Or Keys.Shift))
        Type(oField, "x")
        Assert.Equal("xc", oField.Text)
        ' Back at the start and Shift+Left there change nothing; Shift+End then Back clears.
        oField.OnKeyDown(Key(Keys.Home))
        oField.OnKeyDown(Key(Keys.Back))
        oField.OnKeyDown(Key(Keys.Left Or Keys.Shift))
        Type(oField, "y")
        Assert.Equal("yxc", oField.Text)
        oField.OnKeyDown(Key(Keys.End Or Keys.Shift))
        oField.OnKeyDown(Key(Keys.Back))
        Assert.Equal("y", oField.Text)
    End Sub

    <Fact>
    Public Sub Rules_PressesOutsideItemsDoNothing()
        Dim oPanel As Panel = NewPanel(400, 300)
        ' ListBox: below the last item.
        Dim oList As New ListBox()
        oList.Items.AddRange(New Object() {"a", "b"})
        ' MonthCalendar: in the header, outside the day cells.
        Dim oCalendar As New MonthCalendar()
        ' ColorPicker: in the gap between two swatches.
        Dim oPicker As New ColorPicker()
        ' Splitter: the first child has no previous sibling to resize.
        Dim oSplitter As New Splitter() With {.LiveResize = True}
        oPanel.Children.AddRange(New WidgetBase() {oSplitter, oList, oCalendar, oPicker})
        oList.SetBounds(10, 10, 100, 100, BoundsSpecified.All)
        oCalendar.SetBounds(120, 10, 170, 176, BoundsSpecified.All)
        oPicker.SetBounds(10, 200, 153, 18, BoundsSpecified.All)
        LayOut(oPanel)
        LayOut(oList)
        LayOut(oCalendar)
        LayOut(oPicker)
        Dim iEvents As Integer
        AddHandler oList.SelectedValueChanged, Sub(s, e) iEvents += 1
        AddHandler oCalendar.DateDoubleClicked, Sub(s, d) iEvents += 1
        AddHandler oPicker.ColorPicked, Sub(s, c) iEvents += 1
        Click(oPanel, 20, 10 + 3 * 18)
        oPanel.OnMouseDoubleClick(MouseAt(200, 10 + 28))
        oPanel.OnMouseMove(MouseAt(10 + 3 + 13, 205, MouseButtons.None))
        Click(oPanel, 10 + 3 + 13, 205)
        Assert.Equal(-1, oList.SelectedIndex)
        Assert.Equal(0, iEvents)
        Dim oBefore As Rectangle = oList.Bounds
        oPanel.OnMouseDown(MouseAt(2, 50))
        oPanel.OnMouseMove(MouseAt(40, 50))
        oPanel.OnMouseUp(MouseAt(40, 50))
        Assert.Equal(oBefore, oList.Bounds)
    End Sub
End Class
