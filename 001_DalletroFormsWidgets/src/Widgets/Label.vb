' Shows an optional image beside, above or over a text, and never takes focus. GetPreferedSize
' measures both parts by TextImageRelation and adds padding and margin. InternalLayout applies
' that size when AutoSize is on and nothing else places the label, then splits the padded area
' into oTextBounds and oImageBounds. DrawImageAndText paints into those two rectangles, so they
' hold the result of the last layout. Setters that can change the size call PreferedSizeChanging,
' Padding calls Layout, and BackColor and ShowBorder only repaint.
Imports System.ComponentModel
Imports Dalletro.Forms.Common

Namespace Widgets

''' <summary>
''' The label widget
''' </summary>
<ToolboxBitmap(GetType(ToolboxImages), "Label.png")> _
<Widget(True)> _
Public Class Label
    Inherits WidgetBase

    Protected oRelation As TextImageRelation
    Protected oImageAlign As ContentAlignment
    Protected oTextAlign As ContentAlignment

    ''' <summary>
    ''' Only InternalLayout assigns these rectangles and only DrawImageAndText reads them;
    ''' oImageBounds is assigned only while an image is set.
    ''' </summary>
    Protected oTextBounds As Rectangle
    Protected oImageBounds As Rectangle

    ''' <summary>
    ''' The fields start at the defaults the attributes below declare.
    ''' </summary>
    Public Sub New()
        oRelation = TextImageRelation.ImageBeforeText
        oImageAlign = ContentAlignment.MiddleCenter
        oTextAlign = ContentAlignment.MiddleCenter
        bShowBorder = False
    End Sub

    Public Overrides ReadOnly Property CanFocus() As Boolean
        Get
            Return (False)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Return New Size(100, 20)
        End Get
    End Property

    ''' <summary>
    ''' The BackColor property
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(System.Drawing.Color), "Transparent")> _
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return (oBackColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Colour has no effect on size or layout, so a changed value only repaints.
            If (oBackColor <> Value) Then
                oBackColor = Value
                Invalidate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' AutoSize also controls ShouldSerializeBounds and the size filter in SetBoundsCore.
    ''' </summary>
    <DefaultValue(True), Category("Layout")> _
    Public Overridable Property AutoSize() As Boolean
        Get
            Return (bAutoSize)
        End Get
        Set(ByVal Value As Boolean)
            If (bAutoSize <> Value) Then
                bAutoSize = Value
                PreferedSizeChanging()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Relation between image and text.
    ''' </summary>
    <DefaultValue(GetType(TextImageRelation), "ImageBeforeText"), Category("Appearance")> _
    Public Property TextImageRelation() As TextImageRelation
        Get
            Return (oRelation)
        End Get
        Set(ByVal Value As TextImageRelation)
            If (oRelation <> Value) Then
                oRelation = Value
                PreferedSizeChanging()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the designer's ShouldSerialize naming pattern: bounds are written out only when
    ''' AutoSize is off, because an AutoSize label recomputes its size.
    ''' </summary>
    Private Function ShouldSerializeBounds() As Boolean
        Return (Not bAutoSize)
    End Function

    Public Overrides Sub SetBoundsCore(ByVal _X As Integer, ByVal _Y As Integer, ByVal _Width As Integer, ByVal _Height As Integer, ByVal oSpecified As System.Windows.Forms.BoundsSpecified)
        ' While AutoSize is on, a request that sets nothing but the size is ignored. Example:
        ' Width Or Height masks to None and returns. All masks to Location and passes through, and
        ' its width and height still pass with it.
        If (bAutoSize = True) Then
            Dim oMasked As BoundsSpecified = oSpecified
            oMasked = oMasked And Not BoundsSpecified.Size
            If (oMasked = BoundsSpecified.None) Then
                Return
            End If
        End If
        MyBase.SetBoundsCore(_X, _Y, _Width, _Height, oSpecified)
    End Sub

    ''' <summary>
    ''' The Graphics argument is not used, because TextRenderer measures on its own. Example: a
    ''' 16x16 image and 40x13 text with ImageBeforeText give 56x16, before padding and margin. A
    ''' relation outside the five cases leaves the size at 0x0.
    ''' </summary>
    Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
        Dim oImageSize As Size = New Size(0, 0)
        Dim oResult As Size
        Dim oTextSize As Size = New Size(0, 0)

        If (Image IsNot Nothing) Then
            oImageSize = Image.Size
        End If

        ' Text adds to the size only when it is non-empty and a font is set.
        If (String.IsNullOrEmpty(Text) = False) Then
            If Font IsNot Nothing Then
                oTextSize = TextRenderer.MeasureText(Text, Font)
            End If
        End If

        Select Case oRelation
            Case TextImageRelation.ImageAboveText, TextImageRelation.TextAboveImage
                oResult = New Size(Math.Max(oImageSize.Width, oTextSize.Width), oImageSize.Height + oTextSize.Height)
            Case TextImageRelation.ImageBeforeText, TextImageRelation.TextBeforeImage
                oResult = New Size(oImageSize.Width + oTextSize.Width, Math.Max(oImageSize.Height, oTextSize.Height))
            Case TextImageRelation.Overlay
                oResult = New Size(Math.Max(oImageSize.Width, oTextSize.Width), Math.Max(oImageSize.Height, oTextSize.Height))
        End Select

        oResult.Width += oPadding.Horizontal + oMargin.Horizontal
        oResult.Height += oPadding.Vertical + oMargin.Vertical
        Return (oResult)
    End Function

    ''' <summary>
    ''' An AutoSize label that nothing else places (no dock, no container imposing the layout) takes
    ''' its preferred size. The padded area is then shared by TextImageRelation: the image takes its
    ''' own width (or height) at that side and the text the rest; Overlay gives both the whole area.
    ''' oImageBounds is the image's own rectangle, placed in its part by ImageAlign.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        ' MyBase.SetBoundsCore is called directly because this class's override would drop a
        ' size-only request while AutoSize is on.
        If bAutoSize AndAlso oDock = DockStyle.None AndAlso (oContainer Is Nothing OrElse Not oContainer.ChildrenLayoutImposed) Then
            Dim oPrefered As Size = GetPreferedSize(g)
            If oPrefered <> oBounds.Size Then MyBase.SetBoundsCore(oBounds.X, oBounds.Y, oPrefered.Width, oPrefered.Height, BoundsSpecified.Size)
        End If
        ' The base layout runs after any resize, and the split below reads oBoundsWithoutPadding
        ' only after it.
        MyBase.InternalLayout(g)

        ' With no text, or with Overlay, the image's part and the text both keep the whole padded
        ' area.
        Dim oPart As Rectangle = oBoundsWithoutPadding
        oTextBounds = oBoundsWithoutPadding
        If Image IsNot Nothing Then
            If Not String.IsNullOrEmpty(Text) Then
                Select Case oRelation
                    ' Example: a padded area of 0,0,100,20 and a 16-wide image give the image part
                    ' 0,0,16,20 and the text 16,0,84,20. TextBeforeImage instead puts the image
                    ' part at x 84.
                    Case TextImageRelation.ImageBeforeText
                        oPart.Width = Image.Width
                        oTextBounds = New Rectangle(oPart.Right, oPart.Top, oBoundsWithoutPadding.Width - Image.Width, oPart.Height)
                    Case TextImageRelation.TextBeforeImage
                        oPart = New Rectangle(oBoundsWithoutPadding.Right - Image.Width, oPart.Top, Image.Width, oPart.Height)
                        oTextBounds.Width -= Image.Width
                    Case TextImageRelation.ImageAboveText
                        oPart.Height = Image.Height
                        oTextBounds = New Rectangle(oPart.Left, oPart.Bottom, oPart.Width, oBoundsWithoutPadding.Height - Image.Height)
                    Case TextImageRelation.TextAboveImage
                        oPart = New Rectangle(oPart.Left, oBoundsWithoutPadding.Bottom - Image.Height, oPart.Width, Image.Height)
                        oTextBounds.Height -= Image.Height
                End Select
            End If
            ' ContentAlignment: &H222 are the Center values, &H444 Right, &H70 Middle, &H700 Bottom.
            Dim iLeft As Integer = oPart.Left, iTop As Integer = oPart.Top
            ' The Center and Middle checks add half the spare space, and the Right and Bottom
            ' checks replace the start outright. Example: a 100x20 part and a 16x16 MiddleCenter
            ' image give left +42 and top +2. An image larger than its part gets a negative
            ' offset.
            If (oImageAlign And &H222) <> 0 Then iLeft += (oPart.Width - Image.Width) \ 2
            If (oImageAlign And &H444) <> 0 Then iLeft = oPart.Right - Image.Width
            If (oImageAlign And &H70) <> 0 Then iTop += (oPart.Height - Image.Height) \ 2
            If (oImageAlign And &H700) <> 0 Then iTop = oPart.Bottom - Image.Height
            oImageBounds = New Rectangle(iLeft, iTop, Image.Width, Image.Height)
        End If
    End Sub

     Public Overrides Property Padding() As System.Windows.Forms.Padding
        Get
            Return (oPadding)
        End Get
        Set(ByVal Value As System.Windows.Forms.Padding)
            If (oPadding <> Value) Then
                oPadding = Value
                Layout()
            End If
        End Set
    End Property

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawDefaultBackground(e.Graphics, Me)
    End Sub


    Protected Overridable Sub DrawImageAndText(ByVal e As PaintWidgetArgs)
        Dim oTextColor As Color

        ' An empty or transparent fore colour falls back to the renderer. A label inside a
        ' StatusBar uses its light colour and any other label its dark colour.
        If (oForeColor = Color.Empty) OrElse (oForeColor = Color.Transparent) Then
            If (oContainer IsNot Nothing) AndAlso (TypeOf oContainer Is StatusBar) Then
                oTextColor = e.Renderer.LightForeColor
            Else
                oTextColor = e.Renderer.DarkForeColor
            End If
        Else
            oTextColor = oForeColor
        End If

        If (Image IsNot Nothing) Then
            DrawingHelpers.DrawImage(e.Graphics, Image, oImageBounds, oImageAlign, CBool(IsInheritedEnabled))
        End If

        ' Text is drawn only when a font is set. A disabled label draws it in gray whatever the
        ' fore colour is.
        If (Font IsNot Nothing) Then
            Dim oTextRect As Rectangle = oTextBounds

            If (CBool(IsInheritedEnabled) = True) Then
                ' The alignment is mapped to TextFormatFlags. The Preserve flags keep the Graphics
                ' translation and clip, so the text lands at the widget's offset inside its clip.
                TextRenderer.DrawText(e.Graphics, Text, Font, oTextRect, oTextColor, DrawingHelpers.ContentAlignment2TextFormatFlag(oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
            Else
                TextRenderer.DrawText(e.Graphics, Text, Font, oTextRect, Color.Gray, DrawingHelpers.ContentAlignment2TextFormatFlag(oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The image and text are drawn first, so the border is painted over them.
    ''' </summary>
    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        DrawImageAndText(e)
        If (bShowBorder = True) Then
            e.Renderer.DrawDefaultBorder(e.Graphics, Me)
        End If
    End Sub

    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property ImageAlign() As ContentAlignment
        Get
            Return (oImageAlign)
        End Get
        Set(ByVal value As ContentAlignment)
            If (oImageAlign <> value) Then
                oImageAlign = value
                PreferedSizeChanging()
            End If
        End Set
    End Property


    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleCenter")> _
    Public Property TextAlign() As ContentAlignment
        Get
            Return (oTextAlign)
        End Get
        Set(ByVal value As ContentAlignment)
            If (value <> oTextAlign) Then
                oTextAlign = value
                PreferedSizeChanging()
            End If
        End Set
    End Property


    <Category("Appearance"), DefaultValue(False)> _
    Public Overrides Property ShowBorder() As Boolean
        Get
            Return (bShowBorder)
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other setters, this one repaints even when the value is unchanged.
            bShowBorder = value
            Invalidate()
        End Set
    End Property
End Class

End Namespace
