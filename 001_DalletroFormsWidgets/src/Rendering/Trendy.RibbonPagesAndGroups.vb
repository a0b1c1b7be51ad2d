' Paints the ribbon in the Trendy style: the page switcher strip, the text of tab buttons, the
' background and foreground of ribbon groups, and the brush used for small glyphs. Each method
' takes a Graphics and a widget, reads geometry from the widget's Bounds or BoundsWithoutMargin,
' and reads colors from oColorTable and the shared oBorderPen and glyph brush fields of the class.
' The group background and foreground methods build the same eight-point outline with cut corners,
' so the border drawn by the foreground sits exactly on the edge of the area the background fills.
' The group background method also moves animation state forward by dropping a finished fade
' animation from the group. Outlines are drawn with SmoothingMode set to AntiAlias, and the mode
' is then set to HighSpeed, not back to whatever the caller had.
Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.CodeDom
Imports System.ComponentModel.Design.Serialization
Imports System.Resources
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Animation
Imports System.Windows.Forms

Namespace Rendering
Partial Public Class Trendy
    Implements IToolkitRenderer, IDisposable

    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
    'Ribbon
    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************


    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
    'Fields
    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
#Region "Fields"
    'Widget Objects
#End Region

    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
    'Methods
    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
#Region "Methods"
    '*****************************************************************************************
    'DrawRibbonPageSwitcherBackground
    '
    ''' <summary>
    '''     对功能区页面切换按钮容器进行背景的描绘
    ''' </summary>
    ''' <param name="g">图形容器</param>
    ''' <param name="oPg">欲操作的功能区页面切换按钮容器</param>
    ''' <remarks>使用Trendy风格对欲操作的功能区页面切换按钮容器进行背景的描绘</remarks>
    ''' *****************************************************************************************
    Public Overloads Sub DrawRibbonPageSwitcherBackground(ByVal g As Graphics, ByVal oPg As RibbonPageSwitcher) Implements IToolkitRenderer.DrawRibbonPageSwitcherBackground
        ' The outline rectangle starts from the bounds without margin and is shortened by 1 pixel
        ' while switching or 3 pixels otherwise, and narrowed by 1, so the pen stroke on the right
        ' and bottom edges stays inside the area.
        Dim rcPs As Rectangle = oPg.BoundsWithoutMargin
        ' Only while switching is the whole Bounds, margin included, filled with the ribbon
        ' background color before the rounded outline is painted over it.
        If oPg.IsSwitching() Then
            rcPs.Height -= 1
            Using oFillBrush As New SolidBrush(oColorTable.RibbonBackgroundColor)
                g.FillRectangle(oFillBrush, oPg.Bounds)
            End Using
        Else
            rcPs.Height -= 3
        End If
        rcPs.Width -= 1
        Using pt As GraphicsPath = DrawingHelpers.GetRoundedRectPath(rcPs, 4)
            Using oLinear As New LinearGradientBrush(rcPs,
                                                      oColorTable.RibbonPageSwitcherBgColor1,
                                                      oColorTable.RibbonPageSwitcherBgColor2,
                                                      LinearGradientMode.Vertical)
                ' The blend factors give the share of Color2 at each height: the top fifth goes
                ' from pure Color1 to 20% Color2, the repeated 0.2 position makes a hard step to
                ' full Color2, then it fades back to Color1 at the bottom; at 60% height the
                ' factor is 0.5, an even mix.
                Dim oBlend As New Blend(4)
                oBlend.Positions = New Single() {0.0!, 0.2!, 0.2!, 1.0F}
                oBlend.Factors = New Single() {0.0!, 0.2!, 1.0!, 0.0!}
                oLinear.Blend = oBlend
                g.FillPath(oLinear, pt)
            End Using
            ' Anti-aliasing is switched on only for the curved border; HighSpeed afterwards keeps
            ' the straight shadow and highlight lines one pixel sharp.
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.DrawPath(oBorderPen, pt)
            g.SmoothingMode = SmoothingMode.HighSpeed
            ' A faint shadow of black at alpha 30, two pixels above the bottom of the full Bounds,
            ' running from Left+3 to Right-6.
            Using oShadPen As New Pen(Color.FromArgb(30, Color.Black))
                g.DrawLine(oShadPen, oPg.Bounds.Left + 3, oPg.Bounds.Bottom - 2, oPg.Bounds.Right - 6, oPg.Bounds.Bottom - 2)
            End Using
            ' Each link of the chain is checked because any of them may be Nothing; with no active
            ' page or tab button, no highlight is drawn.
            If Not oPg.ActivePage Is Nothing _
                AndAlso Not oPg.ActivePage.RelatedTabButton Is Nothing _
                AndAlso Not oPg.ActivePage.RelatedTabButton.ParentContainer Is Nothing Then
                Dim nPsTop As Integer = oPg.Bounds.Top
                ' Tab button bounds are offset by the left edge of their parent container to reach
                ' switcher coordinates; with container Left 10 and button 40 to 100, the line runs
                ' from x 51 to 108 along the top edge.
                Dim nPagesLeft As Integer = oPg.ActivePage.RelatedTabButton.ParentContainer.Bounds.Left
                Using oLightPen As New Pen(oColorTable.RibbonPageSwitcherBgColor1)
                    g.DrawLine(oLightPen, oPg.ActivePage.RelatedTabButton.Bounds.Left + nPagesLeft + 1, nPsTop, oPg.ActivePage.RelatedTabButton.Bounds.Right + nPagesLeft - 2, nPsTop)
                End Using
            End If
        End Using
    End Sub
    Public Overloads Sub DrawRibbonTabButtonForeground(g As Graphics, oButton As RibbonTabButton) Implements IToolkitRenderer.DrawRibbonTabButtonForeground
        Dim rcButton As Rectangle
        ' The parent container must be a RibbonTabBar. Any sizing mode at or past ReducePadding in
        ' the enum order draws the text left aligned in bounds inset 3 pixels on each side and 1
        ' more on the right, so a 60 pixel button gets a 53 pixel text box.
        If CType(oButton.ParentContainer, RibbonTabBar).SizingMode >= RibbonTabBarSizingMode.ReducePadding Then
            rcButton = oButton.Bounds
            rcButton.Inflate(-3, 0)
            rcButton.Width -= 1
            ' IIf evaluates both colors and returns an Object, so the result is cast back to
            ' Color; the active tab uses the active foreground color.
            TextRenderer.DrawText(g, oButton.Text, oButton.Font, rcButton,
                            CType(IIf(oButton.IsActive, oColorTable.RibbonTabButtonFgActiveColor, oColorTable.RibbonTabButtonFgInactiveColor), Color),
                             TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
        Else
            TextRenderer.DrawText(g, oButton.Text, oButton.Font, oButton.Bounds,
                             CType(IIf(oButton.IsActive, oColorTable.RibbonTabButtonFgActiveColor, oColorTable.RibbonTabButtonFgInactiveColor), Color),
                             TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
        End If
    End Sub

    Public Overloads Sub DrawRibbonGroupBackground(ByVal g As Graphics, oGroup As RibbonGroup) Implements IToolkitRenderer.DrawRibbonGroupBackground
        ' The outline is the rectangle with each corner cut by a 2 pixel diagonal; Right and
        ' Bottom are exclusive, hence -1 and -3. For Left 0, Top 0, Right 100, Bottom 80 the
        ' points are (0,2) (2,0) (97,0) (99,2) (99,77) (97,79) (2,79) (0,77).
        Dim ptPolygon(7) As Point
        ptPolygon(0) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Top + 2)
        ptPolygon(1) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Top)
        ptPolygon(2) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Top)

        ptPolygon(3) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Top + 2)
        ptPolygon(4) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Bottom - 3)
        ptPolygon(5) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Bottom - 1)
        ptPolygon(6) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Bottom - 1)

        ptPolygon(7) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Bottom - 3)
        Select Case oGroup.DisplayMode
            Case RibbonGroupDisplayMode.Large
                ' Only a popup copy of a large group gets a gradient fill. The brush spans the
                ' full Bounds while the polygon uses the bounds without margin, and the factors 0,
                ' 0, 1, 0 keep the top fifth pure Color1 before a hard step to Color2 that fades
                ' back to Color1 at the bottom.
                If oGroup.GetPopupCopyFlag() Then
                    ptPolygon(0) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Top + 2)
                    ptPolygon(1) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Top)
                    ptPolygon(2) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Top)

                    ptPolygon(3) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Top + 2)
                    ptPolygon(4) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Bottom - 3)
                    ptPolygon(5) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Bottom - 1)
                    ptPolygon(6) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Bottom - 1)

                    ptPolygon(7) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Bottom - 3)
                    Using oLinear As New LinearGradientBrush(oGroup.Bounds,
                                                  oColorTable.RibbonPageSwitcherBgColor1,
                                                  oColorTable.RibbonPageSwitcherBgColor2,
                                                  LinearGradientMode.Vertical)
                        Dim oBlend As New Blend(4)
                        oBlend.Positions = New Single() {0.0!, 0.2!, 0.2!, 1.0F}
                        oBlend.Factors = New Single() {0.0!, 0.0!, 1.0!, 0.0!}
                        oLinear.Blend = oBlend
                        g.FillPolygon(oLinear, ptPolygon)
                    End Using
                End If
                Using oCaption As New SolidBrush(oColorTable.RibbonGroupNormalCaptionColor)
                    ' The caption band is 16 pixels high, ending one pixel above the bottom and
                    ' inset one pixel on each side; for the example bounds it covers x 1 to 98 and
                    ' y 63 to 78.
                    Dim rcGroupCaption As New Rectangle(oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 17,
                                           oGroup.BoundsWithoutMargin.Width - 2,
                                           16)
                    g.FillRectangle(oCaption, rcGroupCaption)
                End Using
                ' White inner highlight along the top and both sides; the sides stop at Bottom-18,
                ' just above the caption band.
                g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1)
                g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 18)
                g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 18)
            Case RibbonGroupDisplayMode.Collapsed
                ' A collapsed group with its popup open gets a gradient fill and a white inner
                ' frame on all four sides, then returns early so the hover and animation overlay
                ' below is never drawn over it.
                If oGroup.IsPopupShown Then
                    Using oLinear As New LinearGradientBrush(oGroup.Bounds,
                                                             oColorTable.CollapsedGroupColor1,
                                                             oColorTable.CollapsedGroupColor2,
                                                             LinearGradientMode.Vertical)
                        Dim oBlend As New Blend(4)
                        oBlend.Positions = New Single() {0.0F, 0.2F, 0.2F, 1.0F}
                        oBlend.Factors = New Single() {0.1F, 0.2F, 1.0F, 0.0F}
                        oLinear.Blend = oBlend
                        g.FillPolygon(oLinear, ptPolygon)
                    End Using
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 3)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 3)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 2, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 2)
                    Return
                Else
                    ' A collapsed group without a popup gets only the white frame and falls
                    ' through to the hover overlay.
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 3)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Top + 1, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 3)
                    g.DrawLine(Pens.White, oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 2, oGroup.BoundsWithoutMargin.Right - 2, oGroup.BoundsWithoutMargin.Bottom - 2)
                End If
        End Select
        ' Without an animation, the overlay uses full opacity 255 and no source event. With one,
        ' the group's current animation is cast to FadeAnimation, and its hot transparency and
        ' source state drive this frame.
        Dim nOpacity As Integer = 255
        Dim eAnimationSrc As AnimationEvent = AnimationEvent.None
        If oGroup.CurrentAnimation IsNot Nothing Then
            nOpacity = CType(oGroup.CurrentAnimation, FadeAnimation).HotTransparency
            '取得动画的原始状态
            eAnimationSrc = CType(oGroup.CurrentAnimation, FadeAnimation).AnimationSource
            ' A finished animation is cleared here, so the next paint falls back to the plain
            ' widget state, but this frame still uses its last values.
            If oGroup.CurrentAnimation.HasFinished Then
                oGroup.CurrentAnimation = Nothing
            End If
        End If
        ' Nothing more is drawn unless the group is hot or an animation is still active.
        If oGroup.State <> WidgetState.Hot AndAlso eAnimationSrc = AnimationEvent.None Then
            Return
        End If
        '若发生动画，则先绘制动画状态与动画原始状态之间需要绘制渐变效果的部分
        Using oBrush As New SolidBrush(Color.FromArgb(CInt(nOpacity * 100 / 255), Color.White))
            g.FillPolygon(oBrush, ptPolygon)
        End Using
        '若发生动画，则接下来绘制组标题背景
        If oGroup.DisplayMode = RibbonGroupDisplayMode.Large Then
            If oGroup.State = WidgetState.Hot OrElse eAnimationSrc <> AnimationEvent.None Then
                ' Large groups also get a hot caption gradient in the same band as the normal
                ' caption, with both colors taking the animation opacity as alpha.
                Dim rcGroupCaption As New Rectangle(oGroup.BoundsWithoutMargin.Left + 1, oGroup.BoundsWithoutMargin.Bottom - 17,
                                               oGroup.BoundsWithoutMargin.Width - 2,
                                               16)
                Using oBrush As New LinearGradientBrush( _
                                    rcGroupCaption, _
                                    Color.FromArgb(nOpacity, oColorTable.RibbonGroupHotCaptionColor1), _
                                    Color.FromArgb(nOpacity, oColorTable.RibbonGroupHotCaptionColor2), _
                                    LinearGradientMode.Vertical)
                    g.FillRectangle(oBrush, rcGroupCaption)
                End Using
            End If
        End If
    End Sub
    Public Overloads Sub DrawRibbonGroupForeground(ByVal g As Graphics, oGroup As RibbonGroup) Implements IToolkitRenderer.DrawRibbonGroupForeground
        ' This is the same eight-point outline as in the background method, so the border lines up
        ' with the filled area.
        Dim ptPolygon(7) As Point
        ptPolygon(0) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Top + 2)
        ptPolygon(1) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Top)
        ptPolygon(2) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Top)

        ptPolygon(3) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Top + 2)
        ptPolygon(4) = New Point(oGroup.BoundsWithoutMargin.Right - 1, oGroup.BoundsWithoutMargin.Bottom - 3)
        ptPolygon(5) = New Point(oGroup.BoundsWithoutMargin.Right - 3, oGroup.BoundsWithoutMargin.Bottom - 1)
        ptPolygon(6) = New Point(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Bottom - 1)

        ptPolygon(7) = New Point(oGroup.BoundsWithoutMargin.Left, oGroup.BoundsWithoutMargin.Bottom - 3)

        g.SmoothingMode = SmoothingMode.AntiAlias
        g.DrawPolygon(oBorderPen, ptPolygon)
        g.SmoothingMode = SmoothingMode.HighSpeed

        Select Case oGroup.DisplayMode
            Case RibbonGroupDisplayMode.Collapsed
                ' The glyph box is 30 by 30, centered horizontally and 7 pixels below the top; for
                ' a group 60 wide it starts at Left+15. CInt rounds the halved odd widths to even.
                Dim rcGlyphBox As New Rectangle(CInt(oGroup.Bounds.Left + (oGroup.Bounds.Width - 30) / 2), oGroup.Bounds.Top + 7, 30, 30)
                '可以绘制完整的圆角矩形
                g.SmoothingMode = SmoothingMode.AntiAlias
                Using ptGlyph As GraphicsPath = DrawingHelpers.GetRoundedRectPath(rcGlyphBox, 4)
                    g.DrawPath(oBorderPen, ptGlyph)
                End Using
                g.SmoothingMode = SmoothingMode.HighSpeed

                ' The box loses 6 pixels of height, so the image is centered in its upper 24
                ' pixels; a group with no image shows only the frame.
                rcGlyphBox.Height -= 6
                If oGroup.Image IsNot Nothing Then
                    DrawingHelpers.DrawImage(g, oGroup.Image, rcGlyphBox, ContentAlignment.MiddleCenter, oGroup.Enabled)
                End If
                ' The group text sits below the glyph box, 40 pixels under the top in a band 20
                ' pixels high, and uses the active tab color.
                TextRenderer.DrawText(g, oGroup.Text, oGroup.Font, New Rectangle(oGroup.Bounds.Left + 2, oGroup.Bounds.Top + 40, oGroup.Bounds.Width, 20), _
                                                                          oColorTable.RibbonTabButtonFgActiveColor, TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)

                ' A small down arrow 10 pixels above the bottom, two pixels left of the horizontal
                ' center, marks that the collapsed group opens a popup.
                DrawingHelpers.DrawGlyph(g, Brushes.DarkBlue, New Point(CInt(oGroup.Bounds.Left - 2 + oGroup.Bounds.Width / 2), oGroup.Bounds.Bottom - 10), DrawingHelpers.GlyphType.SmallDownArrow)
            Case RibbonGroupDisplayMode.Large
                ' The caption text uses the same band as the caption fill from the background
                ' method but is 20 pixels narrower, leaving 18 pixels free at the right; long text
                ' is centered and cut with an ellipsis.
                TextRenderer.DrawText(g, oGroup.Text, oGroup.Font,
                                 New Rectangle(oGroup.BoundsWithoutMargin.Left + 2, oGroup.BoundsWithoutMargin.Bottom - 17, oGroup.BoundsWithoutMargin.Width - 20, 16),
                                 oColorTable.RibbonTabButtonFgInactiveColor,
                                 TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
        End Select
    End Sub
    '
    'GetGlyphBrush
    '
    ''' <summary>
    '''     对功能区小图标进行渲染
    ''' </summary>
    ''' <param name="bEnabled">有效性</param>
    ''' <remarks>使用Trendy风格对Ribbon小图标进行渲染</remarks>
    ''' *****************************************************************************************
    Public Overloads Function GetGlyphBrush(ByVal bEnabled As Boolean) As Brush Implements IToolkitRenderer.GetGlyphBrush
        ' The same field instance is returned on every call, so a caller that disposes it would
        ' break later glyph drawing.
        If bEnabled Then
            Return oGlyphBrush
        Else
            Return oInactiveGlyphBrush
        End If
    End Function
    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************
    ''End Ribbon
    '*****************************************************************************************
    '*****************************************************************************************
    '*****************************************************************************************

#End Region
End Class
End Namespace
