' Paints button and split-button backgrounds and the small key-tip labels for the renderer. It
' picks gradients, translucent overlays and borders from the widget's enabled, popup, checked,
' focused, hot and pressed state. Both button painters read the widget's current fade animation to
' get hot and pressed alpha values from 0 to 255, and they clear that animation from the widget
' once it reports finished, so a paint call also changes widget state. Fills are drawn first and
' borders last, so outlines sit on top of every gradient layer. Colours and blends come from class
' members (oColorTable, oButtonBlend, oSelectedButtonColors) that are read on every call.
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Animation
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Rendering.Enums

Namespace Rendering

    Partial Public Class Trendy
        Implements IToolkitRenderer, IDisposable
        ' Implementing the interface makes it easier to change rendering later

#Region "Other"

#Region "Shared Members"


#End Region

#Region "Member Variables"

        ' Brushes and Pens

        ' Colour Table

        ' Buttons and Menus

#End Region


#Region "General Drawing Helper Functions"

        ' Internal Function used to draw button Background
        Protected Sub DrawButtonBackgroundInternal(ByVal g As Graphics, ByVal oRect As Rectangle, ByVal oButton As Widgets.Button, ByVal bDrawNormalBackground As Boolean, ByVal bRoundedCorners As Boolean)
            ' oPolygon is assigned only when bRoundedCorners is true and oNormalRect only when it
            ' is false; every later use chooses between them by the same flag, so each is read
            ' only in the case that set it.
            Dim oPolygon() As Point
            Dim oNormalRect As Rectangle
            ' Declared As Object, so its Hot, Pressed and Effect members are resolved at run time
            ' rather than checked at compile time.
            Dim oFadeAnimInfo As Object
            Dim oInnerGlowRect As Rectangle

            oFadeAnimInfo = GetFadeAnimInfo(oButton)

            ' A selected button always gets full highlight, so a fade still in progress cannot dim
            ' it; for example, a fade value of 120 is raised to 255 before the hot fill below.
            If oButton.Selected Then oFadeAnimInfo.Hot = 255

            ' Normal Forms
            If bRoundedCorners Then
                ' Because the Pen draws outside the drawing area, making a 1 pixel rectangle drawn with
                ' 2 pixel corners mean the pen can only draw halfway around the corner - need to use a 
                ' highly inaccuracte GraphicsPath to solve the problem, which only works because the
                ' corners are so small, or draw the rectangle one pixel smaller in both directions like 
                ' here
                oPolygon = DrawingHelpers.GetOnePixRoundedPolygon(oRect)
            Else
                ' Normal Form need to reduce the bounding rectangle
                oNormalRect = oRect
                ' DrawRectangle with a one-pixel pen covers Width+1 by Height+1 pixels, so
                ' shrinking by one keeps the right and bottom edges of the outline inside oRect; a
                ' 40x20 rectangle at the origin is outlined over x 0..39 and y 0..19.
                oNormalRect.Width -= 1
                oNormalRect.Height -= 1
            End If


            ' Choose colours depending on State
            If oButton.IsInheritedEnabled Then
                ' With the popup open the button gets the highlight gradient, an optional pushed
                ' tint, a dark glow along the top and a border, and it skips the hot overlay drawn
                ' in the normal-state branch.
                If oButton.IsPopupShown Then

                    ' Handle Popup Open State

                    ' Open::::::::::::::::::
                    Using oPoppedBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, oColorTable.HighLightColor1, oColorTable.HighLightColor2, LinearGradientMode.Vertical)
                        ' The gradient is laid out over oButton.Bounds while the fill covers oRect
                        ' or oPolygon, so the colour bands follow the button's bounds even when
                        ' the painted area differs.
                        oPoppedBrush.Blend = oButtonBlend

                        If bRoundedCorners Then
                            g.FillPolygon(oPoppedBrush, oPolygon)
                        Else
                            g.FillRectangle(oPoppedBrush, oRect)
                        End If
                    End Using

                    ' Draw Pushed State over the top

                    ' Add Blend shading to give pushed look
                    If oButton.State = WidgetState.Pressed Then
                        ' The pushed tint here uses a fixed alpha of 70, while the hot path
                        ' further down scales it by the fade's pressed value.
                        Using oPushedBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(70, oColorTable.PushedColor))
                            If bRoundedCorners Then
                                g.FillPolygon(oPushedBrush, oPolygon)
                            Else
                                g.FillRectangle(oPushedBrush, oRect)
                            End If
                        End Using
                    End If

                    ' Add the inner glow around the top part of the control that gives it a 3d look
                    oInnerGlowRect = oRect
                    ' Only the top 4 pixels receive the glow, fading from black at alpha 50 to
                    ' transparent, which darkens the upper edge.
                    oInnerGlowRect.Height = 4

                    Using oInnerGlowBrush As LinearGradientBrush = New LinearGradientBrush(oInnerGlowRect, System.Drawing.Color.FromArgb(50, System.Drawing.Color.Black), System.Drawing.Color.Transparent, LinearGradientMode.Vertical)
                        If bRoundedCorners Then
                            ' The glow strip builds its own polygon from the strip rectangle
                            ' instead of reusing oPolygon, so it covers only the top band.
                            g.FillPolygon(oInnerGlowBrush, DrawingHelpers.GetOnePixTopRoundedPolygon(oInnerGlowRect))
                        Else
                            g.FillRectangle(oInnerGlowBrush, oInnerGlowRect)
                        End If
                    End Using

                    ' Next draw a border if necessary 
                    If oButton.ShowBorder Then
                        ' While the popup is open the border is drawn fully opaque, with no fade
                        ' alpha.
                        Using oBorderPen As Pen = New Pen(oColorTable.HotButtonBorder)
                            If bRoundedCorners Then
                                g.DrawPolygon(oBorderPen, oPolygon)
                            Else
                                g.DrawRectangle(oBorderPen, oNormalRect)
                            End If
                        End Using
                    End If
                Else

                    ' Handle Normal State

                    ' Selected takes priority, then Checked
                    If oButton.Checked AndAlso Not TypeOf oButton Is Widgets.MenuItem Then

                        ' MDI Menu items that appear in menu items are checked as well as selected
                        ' so should just appear selected
                        ' Checked (and selected)
                        Using oCheckedBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                                                                              oColorTable.FocusHighLightColor1, _
                                                                                                              oColorTable.FocusHighLightColor2, _
                                                                                                              LinearGradientMode.Vertical)
                            ' Setting InterpolationColors replaces the two colours passed to the
                            ' constructor with the multi-stop blend in oSelectedButtonColors, so
                            ' checked buttons use that blend instead of the focus colours.
                            oCheckedBrush.InterpolationColors = oSelectedButtonColors
                            If bRoundedCorners Then
                                g.FillPolygon(oCheckedBrush, oPolygon)
                            Else
                                g.FillRectangle(oCheckedBrush, oRect)
                            End If
                        End Using

                    Else

                        ' Only draw the Background if the control isn't on a CommandBar 
                        If bDrawNormalBackground Then
                            ' Focused and unfocused buttons share the same blend and differ only
                            ' in their two gradient colours.
                            If oButton.Focused Then

                                ' Focused
                                Using oFocusedBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                                                                          oColorTable.FocusHighLightColor1, _
                                                                                                          oColorTable.FocusHighLightColor2, _
                                                                                                          LinearGradientMode.Vertical)

                                    oFocusedBrush.Blend = oButtonBlend

                                    If bRoundedCorners Then
                                        g.FillPolygon(oFocusedBrush, oPolygon)
                                    Else
                                        g.FillRectangle(oFocusedBrush, oRect)
                                    End If
                                End Using

                            Else
                                ' Not Focused
                                Using oNormalBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                                                                                 oColorTable.NormalButtonBackGround1, _
                                                                                                                 oColorTable.NormalButtonBackGround2,
                                                                                                                 LinearGradientMode.Vertical)

                                    oNormalBrush.Blend = oButtonBlend

                                    If bRoundedCorners Then
                                        g.FillPolygon(oNormalBrush, oPolygon)
                                    Else
                                        g.FillRectangle(oNormalBrush, oRect)
                                    End If
                                End Using
                            End If

                            ' draw Border
                            If (oButton.ShowBorder And Not oButton.Checked) Then
                                ' This oBorderPen is not the local pen from the popup branch,
                                ' whose Using scope has ended; it names a pen declared elsewhere
                                ' in the class, so it is not disposed here.
                                If bRoundedCorners Then
                                    g.DrawPolygon(oBorderPen, oPolygon)
                                Else
                                    g.DrawRectangle(oBorderPen, oNormalRect)
                                End If
                            End If

                        End If
                    End If

                    ' draw Hot section over the top, even when Button is pushed
                    ' draw Hot section if Selected, Hot, Pressed or Animating effect
                    If oButton.Selected OrElse oButton.IsHot() OrElse _
                        oButton.State = WidgetState.Pressed OrElse _
                        (oFadeAnimInfo.Effect <> AnimationEvent.None) Then
                        ' Draw Highlight over the top of a checked button
                        Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                            System.Drawing.Color.FromArgb(CInt(oFadeAnimInfo.Hot), oColorTable.HighLightColor1), _
                            System.Drawing.Color.FromArgb(CInt(oFadeAnimInfo.Hot), oColorTable.HighLightColor2), _
                            LinearGradientMode.Vertical)
                            ' The highlight's alpha comes from the fade's Hot value and is laid
                            ' over whatever checked, focused or normal fill was drawn above; a Hot
                            ' value of 128 gives a roughly half-transparent highlight. The overlay
                            ' is drawn even when bDrawNormalBackground is False.
                            oHotBrush.Blend = oButtonBlend

                            If bRoundedCorners Then
                                g.FillPolygon(oHotBrush, oPolygon)
                            Else
                                g.FillRectangle(oHotBrush, oRect)
                            End If
                        End Using
                        ' Add Blend shading to give pushed look
                        If oButton.State = WidgetState.Pressed Then
                            ' The pushed tint's alpha is scaled by the fade's Pressed value: 255
                            ' gives 70, 128 gives CInt(70*128/255) = 35, and 0 makes the tint
                            ' invisible.
                            Using oPushedBrush As SolidBrush = New SolidBrush( _
                                System.Drawing.Color.FromArgb(CInt(70 * oFadeAnimInfo.Pressed / 255), oColorTable.PushedColor))
                                If bRoundedCorners Then
                                    g.FillPolygon(oPushedBrush, oPolygon)
                                Else
                                    g.FillRectangle(oPushedBrush, oRect)
                                End If
                            End Using
                        End If

                        ' Draw a border if necessary 
                        If Not oButton.ShowBorder Then Exit Sub

                        ' The border alpha also follows Hot, so the outline fades in and out with
                        ' the highlight; the early Exit Sub just above only skips this last step.
                        Using oBorderPen As Pen = New Pen(System.Drawing.Color.FromArgb(CInt(oFadeAnimInfo.Hot), oColorTable.HotButtonBorder))
                            If bRoundedCorners Then
                                g.DrawPolygon(oBorderPen, oPolygon)
                            Else
                                g.DrawRectangle(oBorderPen, oNormalRect)
                            End If
                        End Using
                        ' Draw the Selected Border border even if not displaying normal border
                    ElseIf (oButton.Checked And oButton.ShowBorder) Then
                        ' A checked, bordered button that is not hot, pressed or animating gets
                        ' the opaque selected-border colour instead.
                        Using oSelectedPen As Pen = New Pen(oColorTable.ButtonSelectedBorder)
                            If bRoundedCorners Then
                                g.DrawPolygon(oSelectedPen, oPolygon)
                            Else
                                g.DrawRectangle(oSelectedPen, oNormalRect)
                            End If
                        End Using
                    End If
                End If
            Else
                ' Disabled
                If bDrawNormalBackground Then
                    ' When disabled, a non-rounded button is filled over oNormalRect, one pixel
                    ' smaller than the oRect used by the enabled fills.
                    Using oNormalBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                                    oColorTable.DisabledColor1, _
                                                                    oColorTable.DisabledColor2, _
                                                                    LinearGradientMode.Vertical)
                        oNormalBrush.Blend = oButtonBlend

                        If bRoundedCorners Then
                            g.FillPolygon(oNormalBrush, oPolygon)
                        Else
                            g.FillRectangle(oNormalBrush, oNormalRect)
                        End If
                    End Using
                End If

                ' draw Border
                If oButton.ShowBorder Then
                    ' The disabled border is drawn whenever ShowBorder is set, even if the
                    ' background fill was skipped.
                    Using oBorderPen As Pen = New Pen(oColorTable.DisabledBorder)
                        If bRoundedCorners Then
                            g.DrawPolygon(oBorderPen, oPolygon)
                        Else
                            g.DrawRectangle(oBorderPen, oNormalRect)
                        End If
                    End Using
                End If
            End If


        End Sub

        ' Reads the current fade animation state of a widget
        Protected Function GetFadeAnimInfo(ByVal oWidget As WidgetBase) As FadeAnimInfo
            ' If there is no animation and the widget is not a hot menu item, oInfo is returned
            ' with its fields at their default values.
            Dim oInfo As FadeAnimInfo

            If oWidget.CurrentAnimation IsNot Nothing Then
                ' These casts assume the widget's animation is a FadeAnimation; CType raises an
                ' InvalidCastException for any other animation type.
                oInfo.Hot = CType(oWidget.CurrentAnimation, FadeAnimation).HotTransparency
                oInfo.Pressed = CType(oWidget.CurrentAnimation, FadeAnimation).PressedTransparency
                oInfo.Effect = CType(oWidget.CurrentAnimation, FadeAnimation).AnimationSource

                ' Remove the animation once it has run its course
                If oWidget.CurrentAnimation.HasFinished Then
                    ' The values were copied out before the animation is cleared, so its last
                    ' frame is still painted on this call and the next paint sees no animation.
                    oWidget.CurrentAnimation = Nothing
                End If
            ElseIf TypeOf oWidget Is Widgets.MenuItem AndAlso oWidget.IsHot() Then
                ' A hot menu item with no running fade still gets full highlight strength.
                oInfo.Hot = 255
            End If

            Return oInfo
        End Function

#End Region

#Region "Split Buttons"

        ''' <summary>
        ''' Paints a split button in two parts, NonSplitBounds and SplitBounds, always using a
        ''' rounded outline taken from the full Bounds. It reads and clears the fade animation
        ''' inline rather than through GetFadeAnimInfo.
        ''' </summary>
        Public Sub DrawSplitButtonBackground(ByVal g As Graphics, ByVal oButton As SplitButton) Implements IToolkitRenderer.DrawSplitButtonBackground
            ' Hot and pressed alpha start at 255, so without an animation a hot or pressed split
            ' button is painted at full strength.
            Dim iHot As Integer = 255
            Dim iPressed As Integer = 255
            Dim oPolygon() As Point
            Dim eEffect As AnimationEvent = AnimationEvent.None

            If oButton.CurrentAnimation IsNot Nothing Then
                iHot = CType(oButton.CurrentAnimation, FadeAnimation).HotTransparency
                iPressed = CType(oButton.CurrentAnimation, FadeAnimation).PressedTransparency
                eEffect = CType(oButton.CurrentAnimation, FadeAnimation).AnimationSource

                If oButton.CurrentAnimation.HasFinished Then
                    oButton.CurrentAnimation = Nothing
                End If
            End If

            ' As with plain buttons, a selected split button ignores a fade in progress and uses
            ' full highlight.
            If oButton.Selected Then iHot = 255

            ' One rounded polygon over the whole button is used for the outline and for the fills
            ' that cover both halves.
            oPolygon = DrawingHelpers.GetOnePixRoundedPolygon(oButton.Bounds)

            If oButton.IsInheritedEnabled Then
                If oButton.IsPopupShown Then

                    ' Handle Popup Open State
                    If oButton.SplitButtonStyle = SplitButtonStyle.Independant Then
                        ' In the Independant style the main part gets a flat HighLightColor1 fill
                        ' and the split part gets the gradient plus the pushed tint. Each half is
                        ' painted only if its bounds are not empty.
                        If oButton.NonSplitBounds <> Rectangle.Empty Then
                            Using oNonSplitBrush As SolidBrush = New SolidBrush(oColorTable.HighLightColor1)
                                g.FillRectangle(oNonSplitBrush, oButton.NonSplitBounds)
                            End Using
                        End If

                        If oButton.SplitBounds <> Rectangle.Empty Then
                            Using oSplitBrush As LinearGradientBrush = New LinearGradientBrush(oButton.SplitBounds, _
                                                                                                 oColorTable.HighLightColor1, _
                                                                                                 oColorTable.HighLightColor2, _
                                                                                                 LinearGradientMode.Vertical)
                                oSplitBrush.Blend = oButtonBlend
                                g.FillRectangle(oSplitBrush, oButton.SplitBounds)
                            End Using

                            Using oPushedBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(70, oColorTable.PushedColor))
                                g.FillRectangle(oPushedBrush, oButton.SplitBounds)
                            End Using
                        End If
                    ElseIf oButton.NonSplitBounds <> Rectangle.Empty Then
                        ' In the other styles the gradient is laid out over NonSplitBounds but
                        ' fills the whole rounded polygon, and the pushed tint then covers the
                        ' entire button.
                        Using oPoppedBrush As LinearGradientBrush = New LinearGradientBrush(oButton.NonSplitBounds, _
                                                                                             oColorTable.HighLightColor1, _
                                                                                             oColorTable.HighLightColor2, _
                                                                                             LinearGradientMode.Vertical)
                            oPoppedBrush.Blend = oButtonBlend
                            g.FillPolygon(oPoppedBrush, oPolygon)
                        End Using

                        Using oPushedBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(70, oColorTable.PushedColor))
                            g.FillPolygon(oPushedBrush, oPolygon)
                        End Using
                    End If

                    ' Draw the border and the line between the two halves
                    If oButton.ShowBorder Then
                        Using oHotPen As Pen = New Pen(oColorTable.HotButtonBorder)
                            g.DrawPolygon(oHotPen, oPolygon)

                            ' The separator depends on layout. ImageAboveText draws a horizontal
                            ' line at SplitBounds.Top across BoundsWithoutMargin, for example from
                            ' (2,30) to (41,30) when Left is 2, Right is 42 and Top is 30.
                            ' ImageBeforeText draws a vertical line at SplitBounds.Left. Any other
                            ' relation draws no separator.
                            Select Case oButton.TextImageRelation
                                Case TextImageRelation.ImageAboveText
                                    g.DrawLine(oHotPen, oButton.BoundsWithoutMargin.Left, oButton.SplitBounds.Top, oButton.BoundsWithoutMargin.Right - 1, oButton.SplitBounds.Top)
                                Case TextImageRelation.ImageBeforeText
                                    g.DrawLine(oHotPen, oButton.SplitBounds.Left, oButton.BoundsWithoutMargin.Top, oButton.SplitBounds.Left, oButton.BoundsWithoutMargin.Bottom - 1)
                            End Select
                        End Using
                    End If

                    ' Add the inner glow around the top part of the split section
                    If oButton.SplitBounds <> Rectangle.Empty Then
                        ' The glow is limited to the split section and is 6 pixels tall, against 4
                        ' for plain buttons.
                        Dim oInnerGlowRect As Rectangle = oButton.SplitBounds
                        oInnerGlowRect.Height = 6

                        Using oInnerGlowBrush As LinearGradientBrush = New LinearGradientBrush(oInnerGlowRect, System.Drawing.Color.FromArgb(50, System.Drawing.Color.Black), System.Drawing.Color.Transparent, LinearGradientMode.Vertical)
                            g.FillPolygon(oInnerGlowBrush, DrawingHelpers.GetOnePixTopRoundedPolygon(oInnerGlowRect))
                        End Using
                    End If
                Else

                    ' Handle Normal State
                    If oButton.Checked Then
                        ' A checked split button gets the selected multi-stop blend over its whole
                        ' outline before any hot overlay is added.
                        Using oCheckedBrush As LinearGradientBrush = New LinearGradientBrush(oButton.Bounds, _
                                                                                              oColorTable.FocusHighLightColor1, _
                                                                                              oColorTable.FocusHighLightColor2, _
                                                                                              LinearGradientMode.Vertical)
                            oCheckedBrush.InterpolationColors = oSelectedButtonColors
                            g.FillPolygon(oCheckedBrush, oPolygon)
                        End Using

                        If oButton.ShowBorder Then
                            ' The checked border takes the fade's hot alpha, so it fades along
                            ' with the animation.
                            Using oCheckedPen As Pen = New Pen(System.Drawing.Color.FromArgb(iHot, oColorTable.HotButtonBorder))
                                g.DrawPolygon(oCheckedPen, oPolygon)
                            End Using
                        End If
                    End If

                    ' draw Hot section if Selected, Hot, Pressed, Animating or popup shown
                    If oButton.Selected OrElse oButton.IsHot() OrElse _
                        oButton.State = WidgetState.Pressed OrElse _
                        eEffect <> AnimationEvent.None OrElse _
                        oButton.IsPopupShown Then

                        ' In the Independant style, hovering the split part gives it the gradient
                        ' and gives the main part a flat fill. In every other case the main part
                        ' gets the gradient and the split part gets the flat fill.
                        If oButton.SplitButtonStyle = SplitButtonStyle.Independant AndAlso oButton.MouseHoverSplit Then

                            ' Mouse is over the split section
                            If oButton.SplitBounds <> Rectangle.Empty Then
                                Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(oButton.SplitBounds, _
                                    System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor1), _
                                    System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor2), _
                                    LinearGradientMode.Vertical)
                                    oHotBrush.Blend = oButtonBlend
                                    g.FillRectangle(oHotBrush, oButton.SplitBounds)
                                End Using
                            End If

                            If oButton.NonSplitBounds <> Rectangle.Empty Then
                                Using oHotSolidBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor1))
                                    g.FillRectangle(oHotSolidBrush, oButton.NonSplitBounds)
                                End Using
                            End If

                            If oButton.SplitBounds <> Rectangle.Empty Then
                                If oButton.State = WidgetState.Pressed Then
                                    ' The pressed tint on the split part uses 70 * iPressed / 255,
                                    ' so a pressed value of 255 gives alpha 70.
                                    Using oPushedBrush As SolidBrush = New SolidBrush( _
                                        System.Drawing.Color.FromArgb(CInt(70 * iPressed / 255), oColorTable.PushedColor))
                                        If oButton.SplitButtonStyle = SplitButtonStyle.Integral Then
                                            g.FillPolygon(oPushedBrush, oPolygon)
                                        Else
                                            g.FillRectangle(oPushedBrush, oButton.SplitBounds)
                                        End If
                                    End Using
                                End If
                            End If
                        Else

                            ' Mouse is over the main section
                            If oButton.NonSplitBounds <> Rectangle.Empty Then
                                Using oHotBrush As LinearGradientBrush = New LinearGradientBrush(oButton.NonSplitBounds, _
                                    System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor1), _
                                    System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor2), _
                                    LinearGradientMode.Vertical)
                                    oHotBrush.Blend = oButtonBlend
                                    g.FillRectangle(oHotBrush, oButton.NonSplitBounds)
                                End Using
                            End If

                            ' The split section always gets a flat fill at the hot alpha in this
                            ' branch, so both halves stay highlighted together.
                            Using oHotSolidBrush As SolidBrush = New SolidBrush(System.Drawing.Color.FromArgb(iHot, oColorTable.HighLightColor1))
                                g.FillRectangle(oHotSolidBrush, oButton.SplitBounds)
                            End Using

                            If oButton.State = WidgetState.Pressed AndAlso oButton.NonSplitBounds <> Rectangle.Empty Then
                                Using oPushedBrush As SolidBrush = New SolidBrush( _
                                    System.Drawing.Color.FromArgb(CInt(70 * iPressed / 255), oColorTable.PushedColor))
                                    ' The pressed tint on the main part is a plain rectangle for
                                    ' the Independant style or when no border is shown; otherwise
                                    ' it is clipped to a rounded polygon built from
                                    ' NonSplitBounds.
                                    If oButton.SplitButtonStyle = SplitButtonStyle.Independant OrElse Not oButton.ShowBorder Then
                                        g.FillRectangle(oPushedBrush, oButton.NonSplitBounds)
                                    Else
                                        g.FillPolygon(oPushedBrush, DrawingHelpers.GetOnePixRoundedPolygon(oButton.NonSplitBounds))
                                    End If
                                End Using
                            End If
                        End If

                        ' Draw the border and the line between the two halves
                        If oButton.ShowBorder Then
                            ' The border and separator are drawn last with the hot alpha, so they
                            ' sit above every fill and fade with the highlight.
                            Using oHotPen As Pen = New Pen(System.Drawing.Color.FromArgb(iHot, oColorTable.HotButtonBorder))
                                g.DrawPolygon(oHotPen, oPolygon)

                                Select Case oButton.TextImageRelation
                                    Case TextImageRelation.ImageAboveText
                                        g.DrawLine(oHotPen, oButton.BoundsWithoutMargin.Left, oButton.SplitBounds.Top, oButton.BoundsWithoutMargin.Right - 1, oButton.SplitBounds.Top)
                                    Case TextImageRelation.ImageBeforeText
                                        g.DrawLine(oHotPen, oButton.SplitBounds.Left, oButton.BoundsWithoutMargin.Top, oButton.SplitBounds.Left, oButton.BoundsWithoutMargin.Bottom - 1)
                                End Select
                            End Using
                        End If
                    End If
                End If
            End If

        End Sub

#End Region

#Region "Key Tips"

        ''' <summary>
        ''' Draws a key-tip badge in three steps: a rounded gradient background, centred text, then
        ''' the outline, so the outline stays on top of the text edges.
        ''' </summary>
        Public Sub DrawKeyTip(ByVal g As Graphics, ByVal oRect As Rectangle, ByVal sText As String, ByVal bEnabled As Boolean) Implements IToolkitRenderer.DrawKeyTip
            Dim oPolygon() As Point = DrawingHelpers.GetOnePixRoundedPolygon(oRect)

            ' The background fades vertically from white to light grey (220,220,220).
            Using oBackBrush As LinearGradientBrush = New LinearGradientBrush(oRect, System.Drawing.Color.White, System.Drawing.Color.FromArgb(220, 220, 220), LinearGradientMode.Vertical)
                g.FillPolygon(oBackBrush, oPolygon)
            End Using

            ' NoPrefix makes an ampersand in the tip text display literally rather than marking an
            ' underlined mnemonic. Enabled tips use Gray text and disabled tips use LightGray.
            TextRenderer.DrawText(g, sText, SystemFonts.DefaultFont, oRect, _
                                  CType(IIf(bEnabled, System.Drawing.Color.Gray, System.Drawing.Color.LightGray), System.Drawing.Color), _
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.VerticalCenter)

            ' The outline uses the shared system Pens, so no pen is created or disposed here; its
            ' colour follows the same enabled and disabled choice as the text.
            g.DrawPolygon(CType(IIf(bEnabled, Pens.Gray, Pens.LightGray), Pen), oPolygon)
        End Sub

#End Region

#End Region

    End Class

End Namespace
