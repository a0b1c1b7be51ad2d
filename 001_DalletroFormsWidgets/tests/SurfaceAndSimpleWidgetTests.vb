Imports Dalletro.Forms.Widgets.Animation
Imports DockStyle = System.Windows.Forms.DockStyle
Imports Keys = System.Windows.Forms.Keys
Imports MouseButtons = System.Windows.Forms.MouseButtons
Imports Padding = System.Windows.Forms.Padding

''' <summary>
''' The surface, routing, focus, timer service, common events, and the panels, labels,
''' buttons, check boxes, radio buttons and hyperlinks. Nested widgets are driven without a surface
''' (a nested widget's surface bounds need a hidden string) and laid out as their first paint would.
''' </summary>
Public Class SurfaceAndSimpleWidgetTests
    ''' <summary>
    ''' The tests measure text with this same font, so their expected sizes hold only because each
    ''' child widget draws with the font of the panel that NewPanel builds.
    ''' </summary>
    Private Shared ReadOnly oTextFont As New Font(FontFamily.GenericSansSerif, 9)

    ''' <summary>
    ''' Counts the pixels in oArea that pass fTest. Right and Bottom are exclusive, so an area of
    ''' (2, 38, 10, 10) checks exactly 100 pixels. The area must lie inside the bitmap, because
    ''' GetPixel throws for a point outside it.
    ''' </summary>
    Private Shared Function CountPixels(ByVal oBitmap As Bitmap, ByVal oArea As Rectangle, ByVal fTest As Func(Of Color, Boolean)) As Integer
        Dim iCount As Integer = 0
        For x As Integer = oArea.Left To oArea.Right - 1
            For y As Integer = oArea.Top To oArea.Bottom - 1
                If fTest(oBitmap.GetPixel(x, y)) Then iCount += 1
            Next
        Next
        Return iCount
    End Function

    ''' <summary>Text and lines: dark pixels that are not the red test images.</summary>
    Private Shared Function IsDark(ByVal c As Color) As Boolean
        ' CInt widens the first channel so the sum is worked in Integer; a Byte sum would overflow
        ' past 255. A gray of (140, 140, 140) sums to 420 and counts as dark, while (160, 160,
        ' 160) sums to 480 and does not. Pure red sums to only 255, so it is excluded by colour
        ' and not by brightness.
        Return CInt(c.R) + c.G + c.B < 450 AndAlso c.ToArgb() <> Color.Red.ToArgb() AndAlso c.ToArgb() <> Color.Magenta.ToArgb()
    End Function

    Private Shared Function IsGray(ByVal c As Color) As Boolean
        ' Only R against G and G against B are compared, so R and B may differ by up to 14. For
        ' example, (100, 107, 114) still counts as gray.
        Return Math.Abs(CInt(c.R) - c.G) < 8 AndAlso Math.Abs(CInt(c.G) - c.B) < 8
    End Function

    ''' <summary>
    ''' Children are added in the order given. That order decides how docking is applied and how
    ''' TabIndex ties are broken, so callers pass children deliberately.
    ''' </summary>
    Private Shared Function NewPanel(ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal ParamArray oChildren As WidgetBase()) As Panel
        Dim oPanel As New Panel()
        oPanel.Font = oTextFont
        ' Sets the panel to a fixed size at the origin, so child coordinates in the tests double
        ' as coordinates on the painted bitmap.
        oPanel.SetBoundsCore(0, 0, iWidth, iHeight, Windows.Forms.BoundsSpecified.All)
        oPanel.Children.AddRange(oChildren)
        Return oPanel
    End Function

    ''' <summary>
    ''' Counts how many times the surface's timer service has notified it.
    ''' </summary>
    Private Class Subscriber
        Implements ITimerServiceNotifiable
        Public iTicks As Integer
        Public Sub Notify(ByVal oTimer As Windows.Forms.Timer) Implements ITimerServiceNotifiable.Notify
            iTicks += 1
        End Sub
    End Class

    ''' <summary>
    ''' The binding test uses the property names Name and Member as data member strings, so renaming
    ''' them breaks that test.
    ''' </summary>
    Public Class Person
        Public Property Name As String
        Public Property Member As Boolean
    End Class

    <Fact>
    Public Sub SurfaceMainContainerFillsAndPaints()
        Dim oMain As New GradientPanel()
        Dim iPaints As Integer = 0
        ' Counting DrawBackground calls is how the test detects that the main container was
        ' painted.
        AddHandler oMain.DrawBackground, Sub(s, e) iPaints += 1
        Dim oSurface As HostSurface = NewSurface(oMain, New Size(300, 200))
        Try
            Assert.Equal(New Rectangle(0, 0, 300, 200), oMain.Bounds)
            ' NewSurface docks the surface to fill the form, so resizing the form's client area
            ' has to resize the main container with it.
            oSurface.FindForm().ClientSize = New Size(320, 240)
            Assert.Equal(New Rectangle(0, 0, 320, 240), oMain.Bounds)
            oSurface.Refresh()
            Assert.True(iPaints > 0)
            Dim iBefore As Integer = iPaints
            ' Between BeginInit and EndInit a Refresh paints nothing. After EndInit, Update alone
            ' produces a paint, which shows that EndInit leaves the surface needing a repaint.
            oSurface.BeginInit()
            oSurface.Refresh()
            Assert.Equal(iBefore, iPaints)
            oSurface.EndInit()
            oSurface.Update()
            Assert.True(iPaints > iBefore)
        Finally
            ' The form is closed in Finally, so a failed assertion does not leave a shown form and
            ' its timer running for later tests.
            oSurface.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub TabWalksNestedContainersAndKeysReachTheWidget()
        Dim oFirst As New Button() With {.TabIndex = 0}
        Dim oInGroupA As New Checkbox() With {.TabIndex = 1}
        Dim oInGroupB As New Checkbox() With {.TabIndex = 0}
        Dim oGroup As New GroupBox() With {.TabIndex = 1}
        oGroup.Children.AddRange(New WidgetBase() {oInGroupA, oInGroupB})
        Dim oLast As New Button() With {.TabIndex = 2}
        ' The children are added out of TabIndex order (2, 1, 0) so that the walk below is shown
        ' to follow TabIndex and not the collection.
        Dim oMain As Panel = NewPanel(200, 100, oLast, oGroup, oFirst)
        ' Tab as the surface presses it: the first widget, then the next one from the focused
        ' widget's own container.
        Dim oOrder As New List(Of WidgetBase)
        ' Passing Nothing asks for the first tab stop. The group box (TabIndex 1) is entered, not
        ' focused, and its own TabIndex order puts oInGroupB before oInGroupA.
        Dim oFocused As WidgetBase = oMain.GetNextWidget(Nothing, False)
        For i As Integer = 1 To 5
            oOrder.Add(oFocused)
            ' When oInGroupA is the last stop in the group, the group's GetNextWidget moves on to
            ' oLast in the outer panel. After oLast the walk wraps to oFirst, and that fifth step
            ' checks the wrap.
            oFocused = oFocused.ParentContainer.GetNextWidget(oFocused, False)
        Next
        Assert.Equal(New WidgetBase() {oFirst, oInGroupB, oInGroupA, oLast, oFirst}, oOrder.ToArray())
        ' The surface hands the keys to the focused widget.
        Dim oKeys As New List(Of Keys)
        AddHandler oInGroupB.KeyDown, Sub(s, e) oKeys.Add(e.KeyCode)
        ' OnKeyDown is called directly, as the surface would call it for the focused widget.
        oInGroupB.OnKeyDown(New Windows.Forms.KeyEventArgs(Keys.Space))
        Assert.Equal(New Keys() {Keys.Space}, oKeys.ToArray())
    End Sub

    <Fact>
    Public Sub TimerServiceNotifiesItsOneSubscriber()
        Dim oSurface As HostSurface = NewSurface(New GradientPanel())
        Try
            Dim oFirst As New Subscriber(), oSecond As New Subscriber()
            ' Each widget is notified every 10 ms through the surface's single timer.
            oSurface.SuscribeTimerService(oFirst, 10)
            ' PumpUntil gives up after two seconds without failing, so the assertion that follows
            ' is what catches a timer that never fired.
            PumpUntil(Function() oFirst.iTicks >= 2)
            Assert.True(oFirst.iTicks >= 2)
            ' Subscribing a second widget replaces the first. The first count is saved here, and
            ' staying unchanged while the second ticks proves the first was dropped.
            oSurface.SuscribeTimerService(oSecond, 10)
            Dim iFirstTicks As Integer = oFirst.iTicks
            PumpUntil(Function() oSecond.iTicks >= 2)
            Assert.True(oSecond.iTicks >= 2)
            Assert.Equal(iFirstTicks, oFirst.iTicks)
            oSurface.UnsuscribeTimerService(oSecond)
            Dim iSecondTicks As Integer = oSecond.iTicks
            ' A condition that is never true pumps for the full two seconds, giving an
            ' unsubscribed widget every chance to be wrongly notified.
            PumpUntil(Function() False)
            Assert.Equal(iSecondTicks, oSecond.iTicks)
        Finally
            oSurface.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub DrawEventsWrapTheWidgetsOwnPainting()
        ' AutoSize is off so that the bounds set below are kept rather than measured from the
        ' empty text.
        Dim oLabel As New Label() With {.AutoSize = False, .BackColor = Color.White}
        Dim oPanel As Panel = NewPanel(100, 50, oLabel)
        oLabel.SetBounds(10, 10, 60, 20, Windows.Forms.BoundsSpecified.All)
        Dim oSeen As New List(Of String)
        AddHandler oLabel.DrawBackground, Sub(s, e) oSeen.Add("background " & e.Bounds.ToString())
        AddHandler oLabel.DrawForeground, Sub(s, e)
                                              oSeen.Add("foreground")
                                              e.Graphics.FillRectangle(Brushes.Red, e.Bounds)
                                          End Sub
        ' The bitmap starts magenta. (40, 20) lies inside the label's (10, 10, 60, 20), so it
        ' shows the handler's red fill; (5, 5) lies outside, so it shows that nothing is drawn
        ' beyond the bounds.
        Using oBitmap As Bitmap = PaintOn(oLabel, 100, 50)
            Assert.Equal(Color.Red.ToArgb(), oBitmap.GetPixel(40, 20).ToArgb())
            Assert.Equal(Color.Magenta.ToArgb(), oBitmap.GetPixel(5, 5).ToArgb())
        End Using
        ' DrawBackground comes before DrawForeground. Its e.Bounds equals the widget's Bounds in
        ' parent coordinates, here (10, 10, 60, 20), which is also the rectangle the foreground
        ' handler fills.
        Assert.Equal(New String() {"background " & oLabel.Bounds.ToString(), "foreground"}, oSeen.ToArray())
    End Sub

    <Fact>
    Public Sub BoundWidgetsFollowTheCurrentItem()
        Dim oPeople As New List(Of Person) From {New Person With {.Name = "Ann"}, New Person With {.Name = "Bob", .Member = True}}
        Dim oName As New Label(), oMember As New Checkbox()
        Dim oMain As Panel = NewPanel(200, 100, oName, oMember)
        ' One BindingContext shared by both widgets gives them the same currency manager for
        ' oPeople, so a single Position change moves both bindings.
        Dim oContext As New Windows.Forms.BindingContext()
        oName.BindingContext = oContext
        oMember.BindingContext = oContext
        oName.DataBindings.Add("Text", oPeople, "Name")
        oMember.DataBindings.Add("Checked", oPeople, "Member")
        ' The binding starts at position 0, so Ann's values show before anything is moved.
        Assert.Equal("Ann", oName.Text)
        Assert.False(oMember.Checked)
        ' Position 1 is Bob, whose Member is True, so both the label text and the check box must
        ' update.
        oContext(oPeople).Position = 1
        Assert.Equal("Bob", oName.Text)
        Assert.True(oMember.Checked)
    End Sub

    ''' <summary>
    ''' nothing on the surface forwards drag events; a widget raises them when a host
    ''' calls it as the drop target it is.
    ''' </summary>
    <Fact>
    Public Sub DropTargetRaisesDragEvents()
        Dim oButton As New Button()
        Dim oSeen As New List(Of String)
        ' GetData(String) reads back the file name placed in the DataObject below.
        AddHandler oButton.DragEnter, Sub(s, e) oSeen.Add("enter " & CStr(e.Data.GetData(GetType(String))))
        AddHandler oButton.DragOver, Sub(s, e) oSeen.Add("over " & e.X)
        ' The expected "leave True" shows that the widget raises DragLeave with Nothing as its
        ' event args, not with the EventArgs.Empty it was handed.
        AddHandler oButton.DragLeave, Sub(s, e) oSeen.Add("leave " & (e Is Nothing).ToString())
        AddHandler oButton.DragDrop, Sub(s, e) oSeen.Add("drop " & e.Effect.ToString())
        ' The button is used through its IDropTarget implementation, the same way a host would
        ' call a drop target.
        Dim oTarget As Windows.Forms.IDropTarget = oButton
        ' The arguments are key state 0, x 12, y 7, allowed effect Copy and effect Copy. DragOver
        ' reports x and DragDrop reports the effect.
        Dim oArgs As New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject("notes.txt"), 0, 12, 7, Windows.Forms.DragDropEffects.Copy, Windows.Forms.DragDropEffects.Copy)
        oTarget.OnDragEnter(oArgs)
        oTarget.OnDragOver(oArgs)
        oTarget.OnDragLeave(EventArgs.Empty)
        oTarget.OnDragDrop(oArgs)
        Assert.Equal(New String() {"enter notes.txt", "over 12", "leave True", "drop Copy"}, oSeen.ToArray())
    End Sub

    ''' <summary>
    ''' nothing opens a widget's ContextMenu; a right click reaches the widget, whose
    ''' handler finds its menu there.
    ''' </summary>
    <Fact>
    Public Sub RightClickReachesTheWidgetWithItsContextMenu()
        Dim oButton As New Button()
        Dim oMain As Panel = NewPanel(200, 100, oButton)
        ' The button covers (10, 10, 80, 20), so the clicks at (20, 15) land on it.
        oButton.SetBounds(10, 10, 80, 20, Windows.Forms.BoundsSpecified.All)
        oButton.ContextMenu = New ContextMenu()
        Dim oMenuFound As ContextMenu = Nothing
        Dim iClicks As Integer = 0
        AddHandler oButton.Click, Sub(s, e) iClicks += 1
        AddHandler oButton.MouseUp, Sub(s, e)
                                        If e.Button = MouseButtons.Right Then oMenuFound = DirectCast(s, WidgetBase).ContextMenu
                                    End Sub
        ' The right button is pressed and released on the widget. MouseUp delivers it, with the
        ' widget as sender, but it must not count as a Click.
        oMain.OnMouseDown(MouseAt(20, 15, MouseButtons.Right))
        oMain.OnMouseUp(MouseAt(20, 15, MouseButtons.Right))
        Assert.Same(oButton.ContextMenu, oMenuFound)
        Assert.Equal(0, iClicks)
    End Sub

    <Fact>
    Public Sub PanelDocksChildrenInOrder()
        ' With Padding 5, the 200 by 100 panel leaves (5, 5, 190, 90) to share. Left takes 30
        ' columns, leaving (35, 5, 160, 90). Top takes 20 rows, leaving (35, 25, 160, 70). Bottom
        ' takes 10, leaving (35, 25, 160, 60). Right takes 40, leaving (35, 25, 120, 60) for Fill.
        Dim oLeft As New Panel() With {.Width = 30}, oTop As New Panel() With {.Height = 20}
        Dim oBottom As New Panel() With {.Height = 10}, oRight As New Panel() With {.Width = 40}
        Dim oFill As New Panel(), oAfterFill As New Panel()
        oLeft.Dock = DockStyle.Left
        oTop.Dock = DockStyle.Top
        oBottom.Dock = DockStyle.Bottom
        oRight.Dock = DockStyle.Right
        oFill.Dock = DockStyle.Fill
        ' This is docked to Top but added after the Fill child, and it keeps its undocked default
        ' bounds of (0, 0, 100, 100). So children after a Fill child are not laid out by docking.
        oAfterFill.Dock = DockStyle.Top
        Dim oPanel As Panel = NewPanel(200, 100, oLeft, oTop, oBottom, oRight, oFill, oAfterFill)
        oPanel.Padding = New Padding(5)
        LayOut(oPanel)
        Assert.Equal(New Rectangle(5, 5, 30, 90), oLeft.Bounds)
        Assert.Equal(New Rectangle(35, 5, 160, 20), oTop.Bounds)
        Assert.Equal(New Rectangle(35, 85, 160, 10), oBottom.Bounds)
        Assert.Equal(New Rectangle(155, 25, 40, 60), oRight.Bounds)
        Assert.Equal(New Rectangle(35, 25, 120, 60), oFill.Bounds)
        Assert.Equal(New Rectangle(0, 0, 100, 100), oAfterFill.Bounds)
        ' Widening to 300 gives Fill 300 - 10 - 30 - 40 = 220 columns, while its position stays
        ' the same.
        oPanel.SetBoundsCore(0, 0, 300, 100, Windows.Forms.BoundsSpecified.All)
        LayOut(oPanel)
        Assert.Equal(New Rectangle(35, 25, 220, 60), oFill.Bounds)
    End Sub

    <Fact>
    Public Sub GradientPanelPaintsItsGradient()
        Dim oGradient As New GradientPanel()
        oGradient.SetBoundsCore(0, 0, 100, 100, Windows.Forms.BoundsSpecified.All)
        Using oBitmap As Bitmap = PaintOn(oGradient, 100, 100)
            ' With no magenta left, the gradient covers every pixel of the widget's bounds.
            Assert.Equal(0, CountPixels(oBitmap, New Rectangle(0, 0, 100, 100), Function(c) c.ToArgb() = Color.Magenta.ToArgb()))
            ' A pixel near the top is brighter than one lower down, which shows the gradient runs
            ' vertically and not as a flat fill.
            Assert.True(oBitmap.GetPixel(50, 1).GetBrightness() > oBitmap.GetPixel(50, 40).GetBrightness())
        End Using
    End Sub

    <Fact>
    Public Sub PanelWithShadowsFillsAndFramesItsContent()
        Dim oContent As New Panel() With {.Dock = DockStyle.Fill}
        Dim oShadows As New PanelWithShadows()
        oShadows.Children.Add(oContent)
        Dim oMain As Panel = NewPanel(200, 100, oShadows)
        ' The main panel's layout must run first so the shadows panel has its size. Only then can
        ' the shadows panel lay out its docked content.
        LayOut(oMain)
        LayOut(oShadows)
        Assert.Equal(New Rectangle(0, 0, 200, 100), oShadows.Bounds)
        ' Fill content sits 10 pixels inside the shadows panel on every side: 200 by 100 becomes
        ' (10, 10, 180, 80).
        Assert.Equal(New Rectangle(10, 10, 180, 80), oContent.Bounds)
        ' The content is removed so that the painted pixels come from the frame alone. The
        ' 10-pixel border at x 3 is drawn, and the middle at (100, 50) stays magenta.
        oShadows.Children.Remove(oContent)
        Using oBitmap As Bitmap = PaintOn(oShadows, 200, 100)
            Assert.NotEqual(Color.Magenta.ToArgb(), oBitmap.GetPixel(3, 50).ToArgb())
            Assert.Equal(Color.Magenta.ToArgb(), oBitmap.GetPixel(100, 50).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub InfoPanelDrawsItsTextBesideTheIcon()
        Dim oInfo As New InfoPanel() With {.Text = "Click on one of the above buttons."}
        oInfo.Dock = DockStyle.Top
        oInfo.Height = 40
        Dim oMain As Panel = NewPanel(300, 100, oInfo)
        LayOut(oMain)
        Using oBitmap As Bitmap = PaintOn(oInfo, 300, 100)
            Dim oBackground As Color = oBitmap.GetPixel(150, 3)
            ' The background colour is checked inside a range rather than at one exact value: R
            ' and G at 255 and B between 178 and 215.
            Assert.True(oBackground.R = 255 AndAlso oBackground.G = 255 AndAlso oBackground.B >= 178 AndAlso oBackground.B <= 215)
            ' Text must land to the right of x 36, and the first 34 columns, which hold the icon,
            ' must contain no dark pixels.
            Assert.True(CountPixels(oBitmap, New Rectangle(36, 0, 264, 40), AddressOf IsDark) > 20)
            Assert.Equal(0, CountPixels(oBitmap, New Rectangle(0, 0, 34, 40), AddressOf IsDark))
        End Using
    End Sub

    <Fact>
    Public Sub GroupBoxFadesOnHover()
        Dim oGroup As New GroupBox() With {.Text = "Options"}
        Dim oMain As Panel = NewPanel(200, 100, oGroup)
        oGroup.SetBounds(10, 10, 150, 80, Windows.Forms.BoundsSpecified.All)
        LayOut(oGroup)
        ' CaptionSize equals MeasureText with the panel's font, so the group box measures its
        ' caption with the font it inherits from its parent.
        Assert.Equal(Windows.Forms.TextRenderer.MeasureText("Options", oTextFont), oGroup.CaptionSize)
        ' A hover without a button pressed starts a fade toward the hot state.
        oMain.OnMouseMove(MouseAt(50, 50, MouseButtons.None))
        Dim oFade As FadeAnimation = DirectCast(oGroup.CurrentAnimation, FadeAnimation)
        Assert.Equal(AnimationEvent.ToHot, oFade.AnimationSource)
        ' The fade only advances while messages are pumped, so the loop runs until it reports that
        ' it has finished, and then the hot transparency has reached its full 255.
        PumpUntil(Function() oFade.HasFinished)
        Assert.Equal(255, oFade.HotTransparency)
        ' Leaving the container starts the reverse fade, while the state is set back to Normal at
        ' once.
        oMain.OnMouseLeave()
        Assert.Equal(AnimationEvent.FromHot, DirectCast(oGroup.CurrentAnimation, FadeAnimation).AnimationSource)
        Assert.Equal(WidgetState.Normal, oGroup.State)
    End Sub

    <Fact>
    Public Sub PictureBoxDrawsItsImageAtNaturalSize()
        Dim oImage As Bitmap = SolidImage(20, 10, Color.Red)
        Dim oPicture As New PictureBox() With {.Image = oImage, .ShowBorder = False}
        Dim oMain As Panel = NewPanel(200, 100, oPicture)
        oPicture.SetBounds(10, 10, 100, 80, Windows.Forms.BoundsSpecified.All)
        Using oBitmap As Bitmap = PaintOn(oPicture, 200, 100)
            ' Exactly 20 times 10 red pixels means the image is drawn at its own size, neither
            ' stretched to 100 by 80 nor cropped.
            Assert.Equal(20 * 10, CountPixels(oBitmap, New Rectangle(0, 0, 200, 100), Function(c) c.ToArgb() = Color.Red.ToArgb()))
            ' (12, 12) is just inside the picture box's (10, 10) corner, so the image starts at
            ' the box's top left.
            Assert.Equal(Color.Red.ToArgb(), oBitmap.GetPixel(12, 12).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub LabelLaysOutTextAndImage()
        Dim oImage As Bitmap = SolidImage(16, 16, Color.Red)
        Dim oLabel As New Label() With {.Text = "Name", .Image = oImage, .Padding = New Padding(2)}
        Dim oMain As Panel = NewPanel(200, 100, oLabel)
        ' Only the location is set; AutoSize, which is on by default, works out the size during
        ' layout.
        oLabel.Location = New Point(10, 20)
        LayOut(oMain)
        ' The main panel is laid out first and then the label, the same order a first paint would
        ' use, so that the label measures itself with its inherited font.
        LayOut(oLabel)
        Dim oText As Size = Windows.Forms.TextRenderer.MeasureText("Name", oTextFont)
        ' AutoSize: the image before the text, and the padding of 2 on each side.
        Dim oMeasured As New Rectangle(10, 20, 16 + oText.Width + 4, Math.Max(16, oText.Height) + 4)
        Assert.Equal(oMeasured, oLabel.Bounds)
        ' A size set from outside is ignored while AutoSize is on.
        oLabel.Size = New Size(300, 50)
        Assert.Equal(oMeasured, oLabel.Bounds)
        ' The image is centred vertically in the height left inside the padding. If the text were
        ' 15 high, the height would be 20 and the top 22 + (20 - 4 - 16) \ 2 = 22.
        Dim iImageTop As Integer = 22 + (oLabel.Bounds.Height - 4 - 16) \ 2
        Using oBitmap As Bitmap = PaintOn(oLabel, 200, 100)
            ' The image starts at x 12, the label's 10 plus padding 2, and the text follows at 12
            ' + 16 = 28.
            Assert.Equal(16 * 16, CountPixels(oBitmap, New Rectangle(12, iImageTop, 16, 16), Function(c) c.ToArgb() = Color.Red.ToArgb()))
            Assert.True(CountPixels(oBitmap, New Rectangle(28, 22, oText.Width, oText.Height), AddressOf IsDark) > 5)
            ' No dark pixels left of x 28 means neither the text nor an outline spills into the
            ' image column or the label's left edge. The red image is not dark by IsDark.
            Assert.Equal(0, CountPixels(oBitmap, New Rectangle(0, 0, 28, 100), AddressOf IsDark))
        End Using
        ' Disabled through its container: the image is greyed and the text turns gray.
        oMain.Enabled = False
        Using oBitmap As Bitmap = PaintOn(oLabel, 200, 100)
            Assert.Equal(0, CountPixels(oBitmap, oLabel.Bounds, Function(c) c.ToArgb() = Color.Red.ToArgb()))
            Assert.True(CountPixels(oBitmap, New Rectangle(28, 22, oText.Width, oText.Height), AddressOf IsDark) > 5)
            ' Every dark pixel inside the label must be gray, so the text colour turns gray as
            ' well as the image losing its red.
            Assert.Equal(0, CountPixels(oBitmap, oLabel.Bounds, Function(c) IsDark(c) AndAlso Not IsGray(c)))
        End Using
    End Sub

    <Fact>
    Public Sub ButtonFadesAndClicksOnRelease()
        Dim oButton As New Button() With {.Text = "OK"}
        Dim oMain As Panel = NewPanel(200, 100, oButton)
        oButton.SetBounds(10, 10, 80, 24, Windows.Forms.BoundsSpecified.All)
        Dim iClicks As Integer = 0
        AddHandler oButton.Click, Sub(s, e) iClicks += 1
        ' MouseButtons.None makes this a plain hover, which starts the hot fade.
        oMain.OnMouseMove(MouseAt(20, 20, MouseButtons.None))
        Assert.Equal(AnimationEvent.ToHot, DirectCast(oButton.CurrentAnimation, FadeAnimation).AnimationSource)
        ' A press switches the fade to pressed but does not click yet; the Click comes on release.
        oMain.OnMouseDown(MouseAt(20, 20))
        Assert.Equal(AnimationEvent.ToPressed, DirectCast(oButton.CurrentAnimation, FadeAnimation).AnimationSource)
        Assert.Equal(0, iClicks)
        ' Releasing over the button fades out of pressed and raises Click once.
        oMain.OnMouseUp(MouseAt(20, 20))
        Assert.Equal(AnimationEvent.FromPressed, DirectCast(oButton.CurrentAnimation, FadeAnimation).AnimationSource)
        Assert.Equal(1, iClicks)
        ' Released off the button, the press clicks nothing.
        oMain.OnMouseDown(MouseAt(20, 20))
        ' Dragging off the button while pressed keeps the mouse routed to it, but the release
        ' outside its bounds raises no Click.
        oMain.OnMouseMove(MouseAt(150, 80))
        oMain.OnMouseUp(MouseAt(150, 80))
        Assert.Equal(1, iClicks)
        ' A plain hover outside is what finally fades the button out of hot.
        oMain.OnMouseMove(MouseAt(150, 80, MouseButtons.None))
        Assert.Equal(AnimationEvent.FromHot, DirectCast(oButton.CurrentAnimation, FadeAnimation).AnimationSource)
        ' A state set from code raises StateChanged once per change.
        Dim iChanges As Integer = 0
        AddHandler oButton.StateChanged, Sub(s, e) iChanges += 1
        oButton.State = WidgetState.Pressed
        ' Setting the same state a second time is not a change, so StateChanged stays at 1.
        oButton.State = WidgetState.Pressed
        Assert.Equal(1, iChanges)
    End Sub

    <Fact>
    Public Sub CheckboxTogglesThroughItsStates()
        Dim oCheck As New Checkbox() With {.Text = "Private customer", .ThreeState = True}
        Dim oMain As Panel = NewPanel(200, 100, oCheck)
        oCheck.Location = New Point(10, 10)
        LayOut(oMain)
        LayOut(oCheck)
        Dim oText As Size = Windows.Forms.TextRenderer.MeasureText("Private customer", oTextFont)
        ' The default padding of 2 adds 4 to each axis, and the box sits inside it at (12, 12).
        Assert.Equal(New Size(oText.Width + 13 + 3 + 4, oText.Height + 4), oCheck.Size)
        Assert.Equal(New Rectangle(12, 12 + (oText.Height - 13) \ 2, 13, 13), oCheck.CheckRect)
        Dim iChanges As Integer = 0
        AddHandler oCheck.CheckedChanged, Sub() iChanges += 1
        Dim oStates As New List(Of Windows.Forms.CheckState)
        ' Each click steps the ThreeState box from Unchecked to Checked, then Indeterminate, then
        ' back to Unchecked. Each step raises CheckedChanged, giving the 3 changes below.
        For i As Integer = 1 To 3
            oMain.OnMouseDown(MouseAt(15, 15))
            oMain.OnMouseUp(MouseAt(15, 15))
            oStates.Add(oCheck.CheckState)
        Next
        Assert.Equal(New Windows.Forms.CheckState() {Windows.Forms.CheckState.Checked, Windows.Forms.CheckState.Indeterminate, Windows.Forms.CheckState.Unchecked}, oStates.ToArray())
        Assert.Equal(3, iChanges)
        ' The box is drawn in CheckRect and the text after it.
        oCheck.Checked = True
        Using oBitmap As Bitmap = PaintOn(oCheck, 200, 100)
            Dim oBox As Rectangle = oCheck.CheckRect
            ' The box's top-left 11 by 11 pixels must all be painted, while the padding columns
            ' left of the box stay untouched magenta.
            Assert.Equal(0, CountPixels(oBitmap, New Rectangle(oBox.X, oBox.Y, 11, 11), Function(c) c.ToArgb() = Color.Magenta.ToArgb()))
            Assert.Equal(0, CountPixels(oBitmap, New Rectangle(0, 0, oBox.X, 100), Function(c) c.ToArgb() <> Color.Magenta.ToArgb()))
            ' The text starts at x 28, which is the box at 12 plus 13 plus the 3-pixel gap.
            Assert.True(CountPixels(oBitmap, New Rectangle(28, 12, oText.Width, oText.Height), AddressOf IsDark) > 5)
        End Using
    End Sub

    <Fact>
    Public Sub RadioButtonChecksItselfAndUnchecksSiblings()
        Dim oMr As New RadioButton() With {.Text = "Mr"}, oMrs As New RadioButton() With {.Text = "Mrs"}
        Dim oGroup As New GroupBox()
        oGroup.Children.AddRange(New WidgetBase() {oMr, oMrs})
        ' This button lives directly in the main panel, not in the group box, so checking Mr or
        ' Mrs must leave it checked.
        Dim oElsewhere As New RadioButton() With {.Text = "Other", .Checked = True}
        Dim oMain As Panel = NewPanel(200, 100, oGroup, oElsewhere)
        oGroup.SetBounds(0, 0, 150, 60, Windows.Forms.BoundsSpecified.All)
        oElsewhere.Location = New Point(0, 70)
        oMr.Location = New Point(10, 10)
        oMrs.Location = New Point(10, 35)
        ' Only the radio buttons are laid out. The group box's bounds are set directly, and
        ' AutoSize fixes each button's height, which the circle position depends on.
        LayOut(oMr)
        LayOut(oMrs)
        ' The circle sits inside the default padding of 2: at the left of (12, 12, Width - 4, Height - 4).
        Assert.Equal(New Rectangle(12, 12 + (oMr.Height - 4 - 13) \ 2, 13, 13), oMr.CircleBounds)
        Dim oChanges As New List(Of String)
        AddHandler oMr.CheckedChanged, Sub() oChanges.Add("Mr " & oMr.Checked)
        AddHandler oMrs.CheckedChanged, Sub() oChanges.Add("Mrs " & oMrs.Checked)
        ' The group sits at (0, 0), so (15, 15) in panel coordinates falls on Mr at (10, 10) and
        ' (15, 40) falls on Mrs at (10, 35).
        oMain.OnMouseDown(MouseAt(15, 15))
        oMain.OnMouseUp(MouseAt(15, 15))
        oMain.OnMouseDown(MouseAt(15, 40))
        oMain.OnMouseUp(MouseAt(15, 40))
        ' Clicking Mrs unchecks Mr before Mrs reports itself checked, which is the order the
        ' siblings' events arrive in.
        Assert.Equal(New String() {"Mr True", "Mr False", "Mrs True"}, oChanges.ToArray())
        Assert.True(oElsewhere.Checked)
        Using oBitmap As Bitmap = PaintOn(oMrs, 200, 100)
            ' Shrinking the circle by 4 on each side tests its inside: a checked button fills it
            ' completely.
            Assert.Equal(0, CountPixels(oBitmap, Rectangle.Inflate(oMrs.CircleBounds, -4, -4), Function(c) c.ToArgb() = Color.Magenta.ToArgb()))
        End Using
    End Sub

    <Fact>
    Public Sub HyperlinkUnderlinesOnHotAndClicksOnPress()
        Dim oLink As New Hyperlink() With {.Text = "www", .Effect = HyperlinkEffect.UnderlineOnHot, .AutoSize = False}
        Dim oMain As Panel = NewPanel(200, 100, oLink)
        oLink.SetBounds(10, 10, 60, 30, Windows.Forms.BoundsSpecified.All)
        LayOut(oLink)
        Dim iClicks As Integer = 0
        AddHandler oLink.Click, Sub(s, e) iClicks += 1
        Dim iPlain, iHot As Integer
        Using oBitmap As Bitmap = PaintOn(oLink, 200, 100)
            ' The count covers pixels that are neither the magenta background nor white, so the
            ' extra underline pixels raise it once the link is hot.
            iPlain = CountPixels(oBitmap, oLink.Bounds, Function(c) c.ToArgb() <> Color.Magenta.ToArgb() AndAlso c.ToArgb() <> Color.White.ToArgb())
        End Using
        ' The surface would set the hand cursor on enter; the move makes the link hot. (Mono draws
        ' the underline below the measured text height, hence the room under the text.)
        oLink.OnMouseMove(MouseAt(12, 12, MouseButtons.None))
        Using oBitmap As Bitmap = PaintOn(oLink, 200, 100)
            iHot = CountPixels(oBitmap, oLink.Bounds, Function(c) c.ToArgb() <> Color.Magenta.ToArgb() AndAlso c.ToArgb() <> Color.White.ToArgb())
        End Using
        Assert.True(iHot > iPlain)
        oMain.OnMouseDown(MouseAt(12, 12))
        ' A left press alone clicks the link, unlike Button, which waits for the release.
        Assert.Equal(1, iClicks)
        oMain.OnMouseUp(MouseAt(12, 12))
        ' A right press raises no Click.
        oMain.OnMouseDown(MouseAt(12, 12, MouseButtons.Right))
        Assert.Equal(1, iClicks)
    End Sub

    <Fact>
    Public Sub TabOrderSkipsWhatCannotTakeFocus()
        Dim oHidden As New Button() With {.TabIndex = 0, .Visible = False}
        Dim oDisabled As New Button() With {.TabIndex = 1, .Enabled = False}
        Dim oEmptyGroup As New GroupBox() With {.TabIndex = 2}
        Dim oLabel As New Label() With {.TabIndex = 3}
        Dim oTied1 As New Button() With {.TabIndex = 4}, oTied2 As New Button() With {.TabIndex = 4}
        Dim oMain As Panel = NewPanel(200, 100, oHidden, oDisabled, oEmptyGroup, oLabel, oTied1, oTied2)
        ' Forward (the surface's Tab) goes up the TabIndex; ties follow the collection; it wraps.
        Assert.Same(oTied1, oMain.GetNextWidget(Nothing, False))
        Assert.Same(oTied2, oMain.GetNextWidget(oTied1, False))
        ' Forward from the last stop wraps to the first.
        Assert.Same(oTied1, oMain.GetNextWidget(oTied2, False))
        ' Backward goes down the TabIndex.
        Assert.Same(oTied1, oMain.GetNextWidget(oTied2, True))
        ' A widget that cannot take focus cannot be made active.
        Assert.Throws(Of Exception)(Sub() oMain.ActiveWidget = oHidden)
        Assert.Throws(Of Exception)(Sub() oMain.ActiveWidget = oLabel)
        oMain.ActiveWidget = oTied2
        Assert.Same(oTied2, oMain.ActiveWidget)
        ' A group box with nothing focusable in it is no tab stop; once it has one, it is entered.
        Dim oInside As New Button()
        oEmptyGroup.Children.Add(oInside)
        ' With a button inside it, the group box at TabIndex 2 becomes the first stop, and Tab
        ' enters it, landing on its button.
        Assert.Same(oInside, oMain.GetNextWidget(Nothing, False))
    End Sub

    <Fact>
    Public Sub LabelSharesItsAreaByTextImageRelation()
        Dim oImage As Bitmap = SolidImage(10, 10, Color.Red)
        Dim oLabel As New Label() With {.Text = "Text", .Image = oImage, .AutoSize = False}
        Dim oMain As Panel = NewPanel(200, 100, oLabel)
        ' AutoSize is off, so every case below shares the same 100 by 50 area.
        oLabel.SetBounds(0, 0, 100, 50, Windows.Forms.BoundsSpecified.All)
        ' The area shared is the one inside the default padding of 2: (2, 2, 96, 46).
        Dim oCases As New Dictionary(Of Windows.Forms.TextImageRelation, Point) From {
            {Windows.Forms.TextImageRelation.ImageBeforeText, New Point(2, 20)},
            {Windows.Forms.TextImageRelation.TextBeforeImage, New Point(88, 20)},
            {Windows.Forms.TextImageRelation.ImageAboveText, New Point(45, 2)},
            {Windows.Forms.TextImageRelation.TextAboveImage, New Point(45, 38)},
            {Windows.Forms.TextImageRelation.Overlay, New Point(45, 20)}}
        ' For the 10 by 10 image in (2, 2, 96, 46): before the text gives x 2 and y 2 + (46 - 10)
        ' / 2 = 20; after the text gives x 2 + 96 - 10 = 88; above gives x 45, y 2; below gives y
        ' 2 + 46 - 10 = 38; Overlay centres it at (45, 20).
        For Each oCase In oCases
            oLabel.TextImageRelation = oCase.Key
            LayOut(oLabel)
            Using oBitmap As Bitmap = PaintOn(oLabel, 200, 100)
                ' The text may cover part of an overlaid image; none of it lies elsewhere.
                Dim iRed As Integer = CountPixels(oBitmap, New Rectangle(oCase.Value, New Size(10, 10)), Function(c) c.ToArgb() = Color.Red.ToArgb())
                ' More than 40 of the 100 pixels must be red, so that text drawn over an overlaid
                ' image cannot fail the case.
                Assert.True(iRed > 40, oCase.Key.ToString())
                ' All the red in the whole bitmap lies in the expected square, so the image is
                ' drawn once and nowhere else.
                Assert.Equal(iRed, CountPixels(oBitmap, New Rectangle(0, 0, 200, 100), Function(c) c.ToArgb() = Color.Red.ToArgb()))
            End Using
        Next
        ' ImageAlign places the image in its part; a fixed-size label keeps its size.
        oLabel.TextImageRelation = Windows.Forms.TextImageRelation.ImageBeforeText
        ' With the image before the text, its part is only as wide as the image, so BottomRight
        ' lands it at the bottom of the content, (2, 38).
        oLabel.ImageAlign = ContentAlignment.BottomRight
        LayOut(oLabel)
        Using oBitmap As Bitmap = PaintOn(oLabel, 200, 100)
            Assert.Equal(100, CountPixels(oBitmap, New Rectangle(2, 38, 10, 10), Function(c) c.ToArgb() = Color.Red.ToArgb()))
        End Using
        Assert.Equal(New Size(100, 50), oLabel.Size)
    End Sub

    ''' <summary>
    ''' Records the pointer X each time the button reports a drag beginning or moving, so the test
    ''' can check when and where drags start.
    ''' </summary>
    Private Class DragProbe
        Inherits Button
        Public ReadOnly colSeen As New List(Of String)
        Protected Overrides Sub OnMouseDragBegin(ByVal oPt As Point)
            colSeen.Add("begin " & oPt.X)
        End Sub
        Protected Overrides Sub OnMouseDragMove(ByVal oPt As Point)
            colSeen.Add("move " & oPt.X)
        End Sub
    End Class

    <Fact>
    Public Sub MouseRoutingRules()
        Dim oButton As New Button()
        Dim oMain As Panel = NewPanel(200, 100, oButton)
        oButton.SetBounds(10, 10, 80, 20, Windows.Forms.BoundsSpecified.All)
        Dim oSeen As New List(Of String)
        AddHandler oButton.MouseDown, Sub(s, e) oSeen.Add("down")
        ' The recorded X is the value the container received, so "move 180" shows that coordinates
        ' reach the child unchanged rather than converted to its own origin.
        AddHandler oButton.MouseMove, Sub(s, e) oSeen.Add("move " & e.X)
        AddHandler oButton.MouseUp, Sub(s, e) oSeen.Add("up " & e.X)
        AddHandler oButton.MouseWheel, Sub(s, e) oSeen.Add("wheel")
        ' The pressed child keeps the mouse outside its bounds, and the wheel goes to it.
        oMain.OnMouseDown(MouseAt(20, 15))
        oMain.OnMouseMove(MouseAt(180, 90))
        oMain.OnMouseUp(MouseAt(180, 90))
        ' A wheel delta of 120 at a point outside the button still reaches it while it holds the
        ' pressed mouse.
        oMain.OnMouseWheel(New Windows.Forms.MouseEventArgs(MouseButtons.None, 0, 180, 90, 120))
        ' A hover outside moves the mouse off it: nothing more reaches it.
        oMain.OnMouseMove(MouseAt(180, 90, MouseButtons.None))
        oMain.OnMouseWheel(New Windows.Forms.MouseEventArgs(MouseButtons.None, 0, 180, 90, 120))
        ' A disabled child or a disabled container takes no mouse.
        oButton.Enabled = False
        oMain.OnMouseDown(MouseAt(20, 15))
        oButton.Enabled = True
        oMain.Enabled = False
        oMain.OnMouseDown(MouseAt(20, 15))
        ' Neither the disabled button nor the button inside the disabled panel added anything to
        ' the record.
        Assert.Equal(New String() {"down", "move 180", "up 180", "wheel"}, oSeen.ToArray())
        ' A removed child, hovered or active, gets no more of the container's mouse.
        oMain.Enabled = True
        ' This hover over the button records "move 20", which is expected to stay the last entry.
        oMain.OnMouseMove(MouseAt(20, 15, MouseButtons.None))
        oMain.ActiveWidget = oButton
        ' Removing the hovered and active child clears ActiveWidget, and the press at its old
        ' place reaches no one.
        oMain.Children.Remove(oButton)
        oMain.OnMouseDown(MouseAt(20, 15))
        Assert.Equal("move 20", oSeen.Last())
        Assert.Null(oMain.ActiveWidget)
        ' A drag begins once the pointer leaves the drag size, and each move reports the pointer.
        Dim oDrag As New DragProbe()
        oMain.Children.Add(oDrag)
        oDrag.SetBounds(100, 40, 80, 20, Windows.Forms.BoundsSpecified.All)
        oMain.OnMouseDown(MouseAt(110, 45))
        ' A 1-pixel move stays within the drag size and reports nothing. The move to 130 starts
        ' the drag, which is reported at the press point 110, and is then reported as a move
        ' itself.
        oMain.OnMouseMove(MouseAt(111, 45))
        oMain.OnMouseMove(MouseAt(130, 45))
        oMain.OnMouseMove(MouseAt(140, 45))
        oMain.OnMouseUp(MouseAt(140, 45))
        Assert.Equal(New String() {"begin 110", "move 130", "move 140"}, oDrag.colSeen.ToArray())
    End Sub
End Class
