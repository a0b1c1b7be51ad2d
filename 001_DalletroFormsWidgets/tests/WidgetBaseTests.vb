''' <summary>
''' Checks three WidgetBase behaviours, on a 200 by 100 panel or on a live surface: how Dock, Margin
''' and Padding shape a child's bounds after layout, that a mouse press given to the panel reaches
''' the child under the pointer, and that reading a nested widget's BoundsInSurface throws.
''' </summary>
Public Class WidgetBaseTests
    <Fact>
    Public Sub SetBoundsDockMarginPadding()
        Dim oPanel As New Panel()
        oPanel.SetBoundsCore(0, 0, 200, 100, Windows.Forms.BoundsSpecified.All)
        Dim oTop As New Label() With {.AutoSize = False}
        Dim oFree As New Label() With {.AutoSize = False}
        oPanel.Children.AddRange(New WidgetBase() {oTop, oFree})
        oTop.Height = 20
        oTop.Dock = Windows.Forms.DockStyle.Top
        oFree.Location = New Point(10, 40)
        oFree.Size = New Size(50, 30)
        oFree.Margin = New Windows.Forms.Padding(2)
        oFree.Padding = New Windows.Forms.Padding(3)
        LayOut(oPanel)
        ' Docked to the top, the label spans the panel's full 200 width and keeps its 20 height.
        Assert.Equal(New Rectangle(0, 0, 200, 20), oTop.Bounds)
        Assert.Equal(New Rectangle(10, 40, 50, 30), oFree.Bounds)
        ' A margin of 2 trims each side, so (10,40,50,30) becomes (12,42,46,26), and a padding of
        ' 3 then trims that to (15,45,40,20).
        Assert.Equal(New Rectangle(12, 42, 46, 26), oFree.BoundsWithoutMargin)
        Assert.Equal(New Rectangle(15, 45, 40, 20), oFree.BoundsWithoutPadding)
    End Sub

    <Fact>
    Public Sub PressReachesChildUnderPointer()
        Dim oPanel As New Panel()
        oPanel.SetBoundsCore(0, 0, 200, 100, Windows.Forms.BoundsSpecified.All)
        Dim oLeft As New Button(), oRight As New Button()
        oPanel.Children.AddRange(New WidgetBase() {oLeft, oRight})
        oLeft.SetBounds(0, 0, 50, 20, Windows.Forms.BoundsSpecified.All)
        oRight.SetBounds(100, 0, 50, 20, Windows.Forms.BoundsSpecified.All)
        Dim oPressed As Object = Nothing, oAt As Point
        AddHandler oLeft.MouseDown, Sub(s, e) oPressed = s
        AddHandler oRight.MouseDown, Sub(s, e)
                                         oPressed = s
                                         oAt = e.Location
                                     End Sub
        oPanel.OnMouseDown(MouseAt(110, 5))
        ' X 110 lies in the right button's 100 to 150 span, not in the left button's 0 to 50 span.
        Assert.Same(oRight, oPressed)
        ' The handler gets the same point the panel got, not one relative to the button.
        Assert.Equal(New Point(110, 5), oAt)
    End Sub

    <Fact>
    Public Sub NestedWidgetOnLiveSurfaceNeedsHiddenString()
        Dim oPanel As New GradientPanel()
        Dim oSurface As HostSurface = NewSurface(oPanel)
        Dim oButton As New Button()
        oPanel.Children.Add(oButton)
        Assert.ThrowsAny(Of Exception)(Function() oButton.BoundsInSurface)
        ' Closes the form holding the surface so the test leaves no window open.
        oSurface.FindForm().Close()
    End Sub
End Class
