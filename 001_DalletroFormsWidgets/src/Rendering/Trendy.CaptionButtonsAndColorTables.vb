' Paints the title-bar caption buttons for the Trendy renderer and defines the two palettes that
' supply its colours. DrawCaptionButton fills a gradient background, a soft inner highlight and a
' rounded frame only when the button is pressed or hot, then draws a minimize, maximize, close or
' restore glyph from short 1-pixel lines. It takes all of its caption colours from the renderer's
' oColorTable, whose property names match those exposed by TrendyBlueColorTable.
' TrendyBlueColorTable sets every protected colour field in its constructor and exposes each one
' through a read-only property. TrendyBlackColorTable first runs that base constructor and then
' overwrites every field with its own values.
Namespace Rendering

    Partial Public Class Trendy
        Implements IDisposable
        Implements IToolkitRenderer

#Region " Fields and constants "

#End Region

#Region " Methods - Widgets "

        'Draw the caption buttons.
        Public Sub DrawCaptionButton(ByVal g As Graphics, ByVal oButton As Dalletro.Forms.Widgets.Widgets.Button, _
                                     ByVal oRect As Rectangle, ByVal oType As DalletroForm.TitleBarButtonType) Implements IToolkitRenderer.DrawCaptionButton

            ' Shrinks the rectangle so outlines stay inside the caller's area, because
            ' DrawRectangle and DrawPath with a 1-pixel pen put the right and bottom edges at
            ' X+Width and Y+Height. A 20x18 area at (0,0) becomes 19x17, so its right edge lands
            ' on column 19, the last column of the original area. A rectangle only 1 pixel wide or
            ' tall becomes zero-sized here, and LinearGradientBrush rejects a zero-sized rectangle
            ' with an exception.
            oRect.Width -= 1
            oRect.Height -= 1

            ' Pressed is tested first, so a pressed button that is also hot gets the pushed
            ' colours. A button that is neither pressed nor hot gets no background or frame at
            ' all, only the glyph drawn further down.
            If (oButton.State = Dalletro.Forms.Widgets.Widgets.WidgetState.Pressed) Then
                ' A copy shrunk by one pixel on each side, so the white highlight sits just inside
                ' the frame drawn later and is not hidden by it.
                Dim oTempRect As Rectangle = oRect
                oTempRect.Inflate(-1, -1)
                ' The gradient runs top to bottom across oRect, with the blend below controlling
                ' how far each row moves from the first pushed colour toward the second.
                Using oBrush As New Drawing2D.LinearGradientBrush(oRect, oColorTable.CaptionButtonPushedColor1, oColorTable.CaptionButtonPushedColor2, Drawing2D.LinearGradientMode.Vertical)
                    Dim oBlend As New Drawing2D.Blend(4)
                    ' Each factor is the share of the second colour at the matching position. Rows
                    ' go from 0 at the top to 0.4 at mid-height, jump to 1 exactly at the middle,
                    ' then fade back to 0 at the bottom. A row a quarter of the way down gets 0.2,
                    ' and a row three quarters down gets 0.5. The two 0.5 positions produce a hard
                    ' split across the middle of the button.
                    oBlend.Factors = New Single() {0, 0.4F, 1, 0}
                    oBlend.Positions = New Single() {0, 0.5F, 0.5F, 1}
                    oBrush.Blend = oBlend
                    g.FillRectangle(oBrush, oRect)
                End Using
                ' Alpha 100 out of 255 makes the white line semi-transparent, so the gradient
                ' still shows through it.
                Using oHighlightPen As New Pen(Color.FromArgb(100, Color.White))
                    g.DrawRectangle(oHighlightPen, oTempRect)
                End Using
                ' The frame is drawn after the fill and the highlight so it stays on top. Drawing
                ' the fill afterwards would cover the frame's inner pixels.
                Using oFramePen As New Pen(oColorTable.CaptionButtonBorderColor)
                    ' The helper returns a path around oRect with a corner value of 2. The path is
                    ' disposed together with the pen when both Using blocks end.
                    Using oPath As Drawing2D.GraphicsPath = Dalletro.Forms.Common.DrawingHelpers.GetRoundedRectPath(oRect, 2)
                        g.DrawPath(oFramePen, oPath)
                    End Using
                End Using
            ElseIf (oButton.IsHot()) Then
                ' The hot branch repeats the pressed branch step for step and differs only in
                ' using the hot gradient colours. A change to the blend, highlight or frame must
                ' be made in both branches to keep the two states consistent.
                Dim oTempRect As Rectangle = oRect
                oTempRect.Inflate(-1, -1)
                Using oBrush As New Drawing2D.LinearGradientBrush(oRect, oColorTable.CaptionButtonHotColor1, oColorTable.CaptionButtonHotColor2, Drawing2D.LinearGradientMode.Vertical)
                    Dim oBlend As New Drawing2D.Blend(4)
                    oBlend.Factors = New Single() {0, 0.4F, 1, 0}
                    oBlend.Positions = New Single() {0, 0.5F, 0.5F, 1}
                    oBrush.Blend = oBlend
                    g.FillRectangle(oBrush, oRect)
                End Using
                Using oHighlightPen As New Pen(Color.FromArgb(100, Color.White))
                    g.DrawRectangle(oHighlightPen, oTempRect)
                End Using

                Using oFramePen As New Pen(oColorTable.CaptionButtonBorderColor)
                    Using oPath As Drawing2D.GraphicsPath = Dalletro.Forms.Common.DrawingHelpers.GetRoundedRectPath(oRect, 2)
                        g.DrawPath(oFramePen, oPath)
                    End Using
                End Using
            End If

            ' The glyph position comes from the button's Bounds rather than from oRect, so moving
            ' or resizing oRect changes the background but not the glyph. With Bounds at (100,0),
            ' the glyph origin is (105,6).
            Dim oPoint As Point = oButton.Bounds.Location
            oPoint.Offset(5, 6)
            ' A single 1-pixel pen draws every glyph. Thickness comes from drawing adjacent
            ' parallel lines, and a button type not listed in the Select draws no glyph.
            Using oGlyphPen As New Pen(oColorTable.CaptionButtonGlyphColor)
                Select Case oType
                    Case DalletroForm.TitleBarButtonType.Minimize

                        ' Three stacked 9-pixel rows at origin Y+6 to Y+8 form a 3-pixel-thick bar
                        ' at the bottom of the glyph box. With origin (105,6) that is rows 12 to
                        ' 14, columns 105 to 113.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 8, oPoint.X + 8, oPoint.Y + 8)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 7, oPoint.X + 8, oPoint.Y + 7)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 6, oPoint.X + 8, oPoint.Y + 6)

                    Case DalletroForm.TitleBarButtonType.Maximize

                        ' A closed 11x9-pixel outline from the origin to X+10, Y+8, drawn as four
                        ' separate edges.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y, oPoint.X + 10, oPoint.Y)
                        g.DrawLine(oGlyphPen, oPoint.X + 10, oPoint.Y, oPoint.X + 10, oPoint.Y + 8)
                        g.DrawLine(oGlyphPen, oPoint.X + 10, oPoint.Y + 8, oPoint.X, oPoint.Y + 8)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 8, oPoint.X, oPoint.Y)

                        ' Two extra rows under the top edge give the outline a 3-pixel-thick top,
                        ' which reads as a window title bar.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 1, oPoint.X + 10, oPoint.Y + 1)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 2, oPoint.X + 10, oPoint.Y + 2)


                    Case DalletroForm.TitleBarButtonType.Close

                        ' The down-right diagonal is drawn three times, shifted right by 0, 1 and
                        ' 2 pixels, to make a 3-pixel-thick stroke spanning X to X+10 and 8 pixels
                        ' high.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y, oPoint.X + 8, oPoint.Y + 8)
                        g.DrawLine(oGlyphPen, oPoint.X + 1, oPoint.Y, oPoint.X + 9, oPoint.Y + 8)
                        g.DrawLine(oGlyphPen, oPoint.X + 2, oPoint.Y, oPoint.X + 10, oPoint.Y + 8)

                        ' The up-right diagonal uses the same three shifts, so both strokes share
                        ' the same thickness and cross near X+5.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 8, oPoint.X + 8, oPoint.Y)
                        g.DrawLine(oGlyphPen, oPoint.X + 1, oPoint.Y + 8, oPoint.X + 9, oPoint.Y)
                        g.DrawLine(oGlyphPen, oPoint.X + 2, oPoint.Y + 8, oPoint.X + 10, oPoint.Y)


                    Case DalletroForm.TitleBarButtonType.Restore

                        ' Front window: an outline from X to X+6 and from Y+2 to Y+7, with a
                        ' doubled top at rows Y+2 and Y+3.
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 2, oPoint.X + 6, oPoint.Y + 2)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 3, oPoint.X + 6, oPoint.Y + 3)
                        g.DrawLine(oGlyphPen, oPoint.X + 6, oPoint.Y + 2, oPoint.X + 6, oPoint.Y + 7)
                        g.DrawLine(oGlyphPen, oPoint.X + 6, oPoint.Y + 7, oPoint.X, oPoint.Y + 7)
                        g.DrawLine(oGlyphPen, oPoint.X, oPoint.Y + 7, oPoint.X, oPoint.Y + 2)

                        ' Back window: a doubled top at rows Y-1 and Y, which reaches one pixel
                        ' above the glyph origin. With origin (105,6) that is rows 5 and 6.
                        g.DrawLine(oGlyphPen, oPoint.X + 2, oPoint.Y - 1, oPoint.X + 8, oPoint.Y - 1)
                        g.DrawLine(oGlyphPen, oPoint.X + 2, oPoint.Y, oPoint.X + 8, oPoint.Y)
                        ' The back window's right edge stops at Y+4, and the short line below
                        ' joins it to the front window at X+6. The back window therefore looks
                        ' partly hidden behind the front one.
                        g.DrawLine(oGlyphPen, oPoint.X + 8, oPoint.Y - 1, oPoint.X + 8, oPoint.Y + 4)
                        g.DrawLine(oGlyphPen, oPoint.X + 6, oPoint.Y + 4, oPoint.X + 8, oPoint.Y + 4)
                        ' Left stub of the back window, from Y-1 down to Y+2, where it meets the
                        ' front window's top edge.
                        g.DrawLine(oGlyphPen, oPoint.X + 2, oPoint.Y - 1, oPoint.X + 2, oPoint.Y + 2)


                End Select
            End Using

        End Sub

#End Region
    End Class
    ''' <summary>
    ''' Offers a black color table.
    ''' </summary>
    Public Class TrendyBlackColorTable
        Inherits TrendyBlueColorTable

        ''' <summary>
        ''' The base constructor runs first and sets the blue values and a blue form colour table.
        ''' Each assignment here then replaces one of them, and every field the base sets is
        ''' assigned again in this constructor.
        ''' </summary>
        Sub New()
            oBorderColor = Color.FromArgb(137, 135, 133)
            oPushedColor = Color.FromArgb(255, 80, 0)
            oFocusHighLightColor1 = Color.FromArgb(246, 249, 253)
            oFocusHighLightColor2 = Color.FromArgb(126, 188, 224)

            oNormalButtonBackGround1 = Color.FromArgb(255, 255, 255)
            oNormalButtonBackGround2 = Color.FromArgb(207, 216, 225)

            oHighLightColor1 = Color.FromArgb(255, 246, 210)
            oHighLightColor2 = Color.FromArgb(255, 218, 78)
            oGradientPanelColor1 = Color.White
            oGradientPanelColor2 = Color.FromArgb(190, 190, 190)
            oPanelWithShadowColor1 = Color.FromArgb(91, 91, 91)
            oPanelWithShadowColor2 = Color.FromArgb(26, 26, 26)
            oHotButtonBorder = Color.FromArgb(220, 205, 153)

            ' This value and several below (pushed, focus, highlight, hot border, toolbar,
            ' disabled and selected colours) equal the blue table's values. They are assigned
            ' again rather than inherited, so editing one table does not change the other.
            oPanelWithShadowBorder = Color.DarkBlue
            oToolBarColor1 = Color.FromArgb(246, 249, 253)
            oToolBarColor2 = Color.FromArgb(210, 225, 244)
            oDisabledBorder = Color.FromArgb(200, 200, 200)
            oDisabledColor1 = Color.FromArgb(250, 250, 250)
            oDisabledColor2 = Color.FromArgb(225, 225, 225)

            oButtonSelectedColor1 = Color.FromArgb(243, 215, 181)
            oButtonSelectedColor2 = Color.FromArgb(252, 209, 137)
            oButtonSelectedColor3 = Color.FromArgb(251, 196, 102)
            oButtonSelectedColor4 = Color.FromArgb(252, 227, 148)
            oButtonSelectedBorder = Color.FromArgb(174, 142, 92)


            ' Replaces the blue form colour table the base constructor created, so
            ' AssociatedFormColorTable returns this black one.
            Me.oFormColorTable = New DalletroForm.O2k7BlackColorTable()


            Me.oRibbonBackgroundColor = Color.FromArgb(83, 83, 83)
            Me.oRibbonPageSwitcherBgColor1 = Color.FromArgb(235, 235, 235)
            Me.oRibbonPageSwitcherBgColor2 = Color.FromArgb(180, 187, 197)

            Me.oRibbonTabButtonFgActiveColor = Color.Black
            ' Inactive tab text is white here, against the dark ribbon background set above, while
            ' the active tab uses black.
            Me.oRibbonTabButtonFgInactiveColor = Color.White

            Me.oRibbonGroupNormalCaptionColor = Color.FromArgb(166, 168, 168)
            Me.oRibbonGroupHotCaptionColor1 = Color.FromArgb(166, 167, 167)
            Me.oRibbonGroupHotCaptionColor2 = Color.FromArgb(113, 114, 114)

            Me.oStatusBarNormalBackgroundColor1 = Color.FromArgb(178, 178, 178)
            Me.oStatusBarNormalBackgroundColor2 = Color.FromArgb(133, 133, 133)
            Me.oStatusBarExtensionBackgroundColor1 = Color.FromArgb(190, 190, 190)
            Me.oStatusBarExtensionBackgroundColor2 = Color.FromArgb(70, 70, 70)


            ' Both glyph colours are the same grey. The blue table likewise uses one value, dark
            ' blue, for both.
            Me.oGlyphColor1 = Color.Gray
            Me.oGlyphColor2 = Color.Gray

            Me.oRibbonGroupGalleryBgColor = Color.FromArgb(218, 226, 226)


            Me.oApplicationMenuColor1 = Color.FromArgb(90, 90, 90)
            Me.oApplicationMenuColor2 = Color.FromArgb(40, 40, 40)
            Me.oLightForeColor = Color.White
            Me.oDarkForeColor = Color.Black
            Me.oHyperlinkForeColor = Color.Blue

            Me.oMenuHeadingColor = Color.FromArgb(240, 240, 240)

            Me.oButtonGroupColor1 = Color.FromArgb(219, 224, 226)
            Me.oButtonGroupColor2 = Color.FromArgb(209, 215, 217)

            Me.oCollapsedGroupColor1 = Color.FromArgb(184, 188, 194)
            Me.oCollapsedGroupColor2 = Color.FromArgb(159, 164, 173)


            Me.oTooltipDarkColor = Color.FromArgb(220, 220, 220)

            ' The six colours DrawCaptionButton reads: the hot and pushed gradient ends, the frame
            ' colour and the glyph pen colour.
            Me.oCaptionButtonHotColor1 = Color.FromArgb(182, 189, 197)
            Me.oCaptionButtonHotColor2 = Color.FromArgb(132, 143, 156)
            Me.oCaptionButtonPushedColor1 = Color.FromArgb(152, 159, 167)
            Me.oCaptionButtonPushedColor2 = Color.FromArgb(102, 113, 126)
            Me.oCaptionButtonBorderColor = Color.FromArgb(117, 126, 137)
            Me.oCaptionButtonGlyphColor = Color.FromArgb(129, 129, 129)


        End Sub


    End Class

    ''' <summary>
    ''' Base palette holding every colour the renderer reads. Values are fixed in the constructor,
    ''' and callers can only read them through properties.
    ''' </summary>
    Public Class TrendyBlueColorTable

#Region " Fields and constants "

        ''' <summary>
        ''' The fields are protected so that a derived palette can overwrite them in its own
        ''' constructor. Any field left unassigned keeps the Color default, Color.Empty.
        ''' </summary>
        Protected oBorderColor As Color
        Protected oPushedColor As Color
        Protected oFocusHighLightColor1 As Color
        Protected oFocusHighLightColor2 As Color
        Protected oNormalButtonBackGround1 As Color
        Protected oNormalButtonBackGround2 As Color
        Protected oHighLightColor1 As Color
        Protected oHighLightColor2 As Color
        Protected oGradientPanelColor1 As Color
        Protected oGradientPanelColor2 As Color
        Protected oPanelWithShadowColor1 As Color
        Protected oPanelWithShadowColor2 As Color
        Protected oHotButtonBorder As Color
        Protected oPanelWithShadowBorder As Color
        Protected oToolBarColor1 As Color
        Protected oToolBarColor2 As Color
        Protected oDisabledBorder As Color
        Protected oDisabledColor1 As Color
        Protected oDisabledColor2 As Color
        Protected oButtonSelectedColor1 As Color
        Protected oButtonSelectedColor2 As Color
        Protected oButtonSelectedColor3 As Color
        Protected oButtonSelectedColor4 As Color
        Protected oButtonSelectedBorder As Color
        Protected oGlyphColor1 As Color
        Protected oGlyphColor2 As Color
        Protected oRibbonBackgroundColor As Color
        Protected oRibbonPageSwitcherBgColor1 As Color
        Protected oRibbonPageSwitcherBgColor2 As Color
        Protected oRibbonTabButtonFgActiveColor As Color
        Protected oRibbonTabButtonFgInactiveColor As Color
        ''' <summary>
        ''' Typed as the blue form table, so any form table stored here must be assignable to that
        ''' type.
        ''' </summary>
        Protected oFormColorTable As DalletroForm.O2k7blueColorTable
        Protected oRibbonGroupNormalCaptionColor As Color
        Protected oRibbonGroupHotCaptionColor1 As Color
        Protected oRibbonGroupHotCaptionColor2 As Color
        Protected oStatusBarNormalBackgroundColor1 As Color
        Protected oStatusBarNormalBackgroundColor2 As Color
        Protected oStatusBarExtensionBackgroundColor1 As Color
        Protected oStatusBarExtensionBackgroundColor2 As Color
        Protected oRibbonGroupGalleryBgColor As Color
        Protected oApplicationMenuColor1 As Color
        Protected oApplicationMenuColor2 As Color
        Protected oLightForeColor As Color
        Protected oDarkForeColor As Color
        Protected oHyperlinkForeColor As Color
        Protected oMenuHeadingColor As Color
        Protected oButtonGroupColor1 As Color
        Protected oButtonGroupColor2 As Color
        Protected oCollapsedGroupColor1 As Color
        Protected oCollapsedGroupColor2 As Color
        Protected oTooltipDarkColor As Color
        Protected oCaptionButtonHotColor1 As Color
        Protected oCaptionButtonHotColor2 As Color
        Protected oCaptionButtonPushedColor1 As Color
        Protected oCaptionButtonPushedColor2 As Color
        Protected oCaptionButtonBorderColor As Color
        Protected oCaptionButtonGlyphColor As Color
#End Region

#Region " Constructor "
        ''' <summary>
        ''' Assigns every field declared above. A new colour field must be set here and in
        ''' TrendyBlackColorTable, or it will read as Color.Empty.
        ''' </summary>
        Sub New()
            ' This form table object is discarded and replaced when a derived constructor assigns
            ' its own.
            Me.oFormColorTable = New DalletroForm.O2k7blueColorTable()

            oCaptionButtonHotColor1 = Color.FromArgb(237, 244, 255)
            oCaptionButtonHotColor2 = Color.FromArgb(210, 228, 254)
            oCaptionButtonPushedColor1 = Color.FromArgb(196, 219, 250)
            oCaptionButtonPushedColor2 = Color.FromArgb(138, 180, 232)
            oCaptionButtonBorderColor = Color.FromArgb(158, 193, 241)
            oCaptionButtonGlyphColor = Color.FromArgb(125, 146, 174)


            oBorderColor = Color.FromArgb(142, 150, 208)
            oPushedColor = Color.FromArgb(255, 80, 0)
            oFocusHighLightColor1 = Color.FromArgb(246, 249, 253)
            oFocusHighLightColor2 = Color.FromArgb(126, 188, 224)
            oNormalButtonBackGround1 = Color.FromArgb(246, 249, 253)
            oNormalButtonBackGround2 = Color.FromArgb(210, 225, 244)
            oHighLightColor1 = Color.FromArgb(255, 246, 210)
            oHighLightColor2 = Color.FromArgb(255, 218, 78)
            oGradientPanelColor1 = Color.White
            oGradientPanelColor2 = Color.FromArgb(198, 231, 246)
            oPanelWithShadowColor1 = Color.FromArgb(182, 206, 238)
            oPanelWithShadowColor2 = Color.FromArgb(101, 144, 204)
            oHotButtonBorder = Color.FromArgb(220, 205, 153)

            oPanelWithShadowBorder = Color.DarkBlue
            oToolBarColor1 = Color.FromArgb(246, 249, 253)
            oToolBarColor2 = Color.FromArgb(210, 225, 244)
            oDisabledBorder = Color.FromArgb(200, 200, 200)
            oDisabledColor1 = Color.FromArgb(250, 250, 250)
            oDisabledColor2 = Color.FromArgb(225, 225, 225)

            oButtonSelectedColor1 = Color.FromArgb(243, 215, 181)
            oButtonSelectedColor2 = Color.FromArgb(252, 209, 137)
            oButtonSelectedColor3 = Color.FromArgb(251, 196, 102)
            oButtonSelectedColor4 = Color.FromArgb(252, 227, 148)
            oButtonSelectedBorder = Color.FromArgb(174, 142, 92)

            Me.oRibbonBackgroundColor = Color.FromArgb(191, 219, 255)
            Me.oRibbonPageSwitcherBgColor1 = Color.FromArgb(223, 236, 247)
            Me.oRibbonPageSwitcherBgColor2 = Color.FromArgb(195, 216, 237)

            Me.oRibbonTabButtonFgActiveColor = Color.DarkBlue
            Me.oRibbonTabButtonFgInactiveColor = Color.DarkBlue

            Me.oRibbonGroupNormalCaptionColor = Color.FromArgb(193, 216, 240)
            Me.oRibbonGroupHotCaptionColor1 = Color.FromArgb(201, 225, 255)
            Me.oRibbonGroupHotCaptionColor2 = Color.FromArgb(213, 236, 255)

            Me.oStatusBarNormalBackgroundColor1 = Color.FromArgb(215, 229, 247)
            Me.oStatusBarNormalBackgroundColor2 = Color.FromArgb(179, 208, 245)
            Me.oStatusBarExtensionBackgroundColor1 = Color.FromArgb(197, 220, 248)
            Me.oStatusBarExtensionBackgroundColor2 = Color.FromArgb(116, 149, 194)


            Me.oGlyphColor1 = Color.DarkBlue
            Me.oGlyphColor2 = Color.DarkBlue

            Me.oRibbonGroupGalleryBgColor = Color.FromArgb(214, 230, 246)

            Me.oApplicationMenuColor1 = Color.FromArgb(203, 233, 251)
            Me.oApplicationMenuColor2 = Color.FromArgb(179, 204, 235)
            Me.oLightForeColor = Color.DarkBlue
            Me.oDarkForeColor = Color.DarkBlue
            Me.oHyperlinkForeColor = Color.DarkBlue

            Me.oMenuHeadingColor = Color.FromArgb(221, 231, 238)

            Me.oButtonGroupColor1 = Color.FromArgb(208, 225, 247)
            Me.oButtonGroupColor2 = Color.FromArgb(188, 208, 233)

            Me.oCollapsedGroupColor1 = Color.FromArgb(155, 180, 215)
            Me.oCollapsedGroupColor2 = Color.FromArgb(119, 153, 200)

            Me.oTooltipDarkColor = Color.FromArgb(207, 221, 240)

        End Sub

#End Region

#Region " Public Interface "

        ''' <summary>
        ''' The caption button properties below feed DrawCaptionButton. Hot and pushed each come as
        ''' a gradient pair, with 1 the start colour and 2 the end colour.
        ''' </summary>
        Public ReadOnly Property CaptionButtonHotColor1() As Color
            Get
                Return Me.oCaptionButtonHotColor1
            End Get
        End Property

        Public ReadOnly Property CaptionButtonHotColor2() As Color
            Get
                Return Me.oCaptionButtonHotColor2
            End Get
        End Property
        Public ReadOnly Property CaptionButtonPushedColor1() As Color
            Get
                Return Me.oCaptionButtonPushedColor1
            End Get
        End Property
        Public ReadOnly Property CaptionButtonPushedColor2() As Color
            Get
                Return Me.oCaptionButtonPushedColor2
            End Get
        End Property
        Public ReadOnly Property CaptionButtonBorderColor() As Color
            Get
                Return Me.oCaptionButtonBorderColor
            End Get
        End Property
        Public ReadOnly Property CaptionButtonGlyphColor() As Color
            Get
                Return Me.oCaptionButtonGlyphColor
            End Get
        End Property

        Public ReadOnly Property TooltipDarkColor() As Color
            Get
                Return Me.oTooltipDarkColor
            End Get
        End Property

        Public ReadOnly Property CollapsedGroupColor1() As Color
            Get
                Return Me.oCollapsedGroupColor1
            End Get
        End Property

        Public ReadOnly Property CollapsedGroupColor2() As Color
            Get
                Return Me.oCollapsedGroupColor2
            End Get
        End Property

        Public ReadOnly Property ButtonGroupColor1() As Color
            Get
                Return Me.oButtonGroupColor1
            End Get
        End Property
        Public ReadOnly Property ButtonGroupColor2() As Color
            Get
                Return Me.oButtonGroupColor2
            End Get
        End Property
        Public ReadOnly Property MenuHeadingColor() As Color
            Get
                Return Me.oMenuHeadingColor
            End Get
        End Property
        ''' <summary>
        ''' In the blue table these three foreground colours share one value. The black table gives
        ''' them white, black and blue.
        ''' </summary>
        Public ReadOnly Property LightForeColor() As Color
            Get
                Return Me.oLightForeColor
            End Get
        End Property

        Public ReadOnly Property DarkForeColor() As Color
            Get
                Return Me.oDarkForeColor
            End Get
        End Property

        Public ReadOnly Property HyperlinkForeColor() As Color
            Get
                Return Me.oHyperlinkForeColor
            End Get
        End Property

        Public ReadOnly Property ApplicationMenuColor1() As Color
            Get
                Return Me.oApplicationMenuColor1
            End Get
        End Property
        Public ReadOnly Property ApplicationMenuColor2() As Color
            Get
                Return Me.oApplicationMenuColor2
            End Get
        End Property

        ''' <summary>
        ''' Returns the gallery background set in the constructor, unlike the sibling properties, it
        ''' does not use the Me prefix.
        ''' </summary>
        Public ReadOnly Property RibbonGroupGalleryBgColor() As Color
            Get
                Return oRibbonGroupGalleryBgColor
            End Get
        End Property


        Public ReadOnly Property GlyphColor1() As Color
            Get
                Return Me.oGlyphColor1
            End Get
        End Property
        Public ReadOnly Property GlyphColor2() As Color
            Get
                Return Me.oGlyphColor2
            End Get
        End Property


        Public ReadOnly Property StatusBarNormalBackgroundColor1() As Color
            Get
                Return Me.oStatusBarNormalBackgroundColor1
            End Get
        End Property
        Public ReadOnly Property StatusBarNormalBackgroundColor2() As Color
            Get
                Return Me.oStatusBarNormalBackgroundColor2
            End Get
        End Property
        Public ReadOnly Property StatusBarExtensionBackgroundColor1() As Color
            Get
                Return Me.oStatusBarExtensionBackgroundColor1
            End Get
        End Property
        Public ReadOnly Property StatusBarExtensionBackgroundColor2() As Color
            Get
                Return Me.oStatusBarExtensionBackgroundColor2
            End Get
        End Property




        Public ReadOnly Property RibbonGroupHotCaptionColor1() As Color
            Get
                Return Me.oRibbonGroupHotCaptionColor1
            End Get
        End Property
        Public ReadOnly Property RibbonGroupHotCaptionColor2() As Color
            Get
                Return Me.oRibbonGroupHotCaptionColor2
            End Get
        End Property
        Public ReadOnly Property RibbonGroupNormalCaptionColor() As Color
            Get
                Return Me.oRibbonGroupNormalCaptionColor
            End Get
        End Property

        Public ReadOnly Property RibbonTabButtonFgActiveColor() As Color
            Get
                Return Me.oRibbonTabButtonFgActiveColor
            End Get
        End Property
        Public ReadOnly Property RibbonTabButtonFgInactiveColor() As Color
            Get
                Return Me.oRibbonTabButtonFgInactiveColor
            End Get
        End Property

        ''' <summary>
        ''' This is the only overridable property in the class, so a derived palette can supply its
        ''' form table through an override as well as through the field.
        ''' </summary>
        Public Overridable ReadOnly Property AssociatedFormColorTable() As DalletroForm.O2k7blueColorTable
            Get
                Return Me.oFormColorTable
            End Get
        End Property

        Public ReadOnly Property RibbonPageSwitcherBgColor1() As Color
            Get
                Return Me.oRibbonPageSwitcherBgColor1
            End Get
        End Property
        Public ReadOnly Property RibbonPageSwitcherBgColor2() As Color
            Get
                Return Me.oRibbonPageSwitcherBgColor2
            End Get
        End Property

        Public ReadOnly Property RibbonBackgroundColor() As Color
            Get
                Return Me.oRibbonBackgroundColor
            End Get
        End Property

        ''' <summary>
        ''' The selected-button border, paired with the four selected colours that follow. Both
        ''' constructors give these five the same values.
        ''' </summary>
        Public ReadOnly Property ButtonSelectedBorder() As Color
            Get
                Return Me.oButtonSelectedBorder
            End Get
        End Property
        Public ReadOnly Property ButtonSelectedColor1() As Color
            Get
                Return Me.oButtonSelectedColor1
            End Get
        End Property
        Public ReadOnly Property ButtonSelectedColor2() As Color
            Get
                Return Me.oButtonSelectedColor2
            End Get
        End Property
        Public ReadOnly Property ButtonSelectedColor3() As Color
            Get
                Return Me.oButtonSelectedColor3
            End Get
        End Property
        Public ReadOnly Property ButtonSelectedColor4() As Color
            Get
                Return Me.oButtonSelectedColor4
            End Get
        End Property

        ''' <summary>
        ''' The disabled gradient pair and the disabled border below hold the same values in both
        ''' tables.
        ''' </summary>
        Public ReadOnly Property DisabledColor1() As Color
            Get
                Return Me.oDisabledColor1
            End Get
        End Property
        Public ReadOnly Property DisabledColor2() As Color
            Get
                Return Me.oDisabledColor2
            End Get
        End Property
        Public ReadOnly Property DisabledBorder() As Color
            Get
                Return Me.oDisabledBorder
            End Get
        End Property

        Public ReadOnly Property ToolBarColor1() As Color
            Get
                Return Me.oToolBarColor1
            End Get
        End Property
        Public ReadOnly Property ToolBarColor2() As Color
            Get
                Return Me.oToolBarColor2
            End Get
        End Property


        ''' <summary>
        ''' The blue and black tables set different values for BorderColor, while PushedColor below
        ''' is identical in both.
        ''' </summary>
        Public ReadOnly Property BorderColor() As Color
            Get
                Return Me.oBorderColor
            End Get
        End Property
        Public ReadOnly Property PushedColor() As Color
            Get
                Return Me.oPushedColor
            End Get
        End Property
        Public ReadOnly Property FocusHighLightColor1() As Color
            Get
                Return Me.oFocusHighLightColor1
            End Get
        End Property
        Public ReadOnly Property FocusHighLightColor2() As Color
            Get
                Return Me.oFocusHighLightColor2
            End Get
        End Property


        Public ReadOnly Property NormalButtonBackGround1() As Color
            Get
                Return Me.oNormalButtonBackGround1
            End Get
        End Property
        Public ReadOnly Property NormalButtonBackGround2() As Color
            Get
                Return Me.oNormalButtonBackGround2
            End Get
        End Property
        Public ReadOnly Property HighLightColor1() As Color
            Get
                Return Me.oHighLightColor1
            End Get
        End Property
        Public ReadOnly Property HighLightColor2() As Color
            Get
                Return Me.oHighLightColor2
            End Get
        End Property
        Public ReadOnly Property GradientPanelColor1() As Color
            Get
                Return Me.oGradientPanelColor1
            End Get
        End Property
        Public ReadOnly Property GradientPanelColor2() As Color
            Get
                Return Me.oGradientPanelColor2
            End Get
        End Property
        Public ReadOnly Property PanelWithShadowColor1() As Color
            Get
                Return Me.oPanelWithShadowColor1
            End Get
        End Property
        Public ReadOnly Property PanelWithShadowColor2() As Color
            Get
                Return Me.oPanelWithShadowColor2
            End Get
        End Property
        ''' <summary>
        ''' This is the same value in both tables, set separately in each constructor.
        ''' </summary>
        Public ReadOnly Property HotButtonBorder() As Color
            Get
                Return Me.oHotButtonBorder
            End Get
        End Property
        ''' <summary>
        ''' PanelWithShadowBorder is dark blue in both tables, including the black palette.
        ''' </summary>
        Public ReadOnly Property PanelWithShadowBorder() As Color
            Get
                Return Me.oPanelWithShadowBorder
            End Get
        End Property

#End Region

    End Class

End Namespace
