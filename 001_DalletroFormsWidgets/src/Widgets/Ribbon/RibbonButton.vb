' A ribbon variant of SplitButton that draws a border, edits its text as multi-line at design time
' and never takes focus. It measures its preferred size from its image and text according to the
' text-image relation, and it places key tips and the quick-access key badge. CalculateBounds
' decides where a drop-down arrow goes, and OnDrawForeground draws that arrow after the image and
' text. Whenever a popup is attached, the text used for both measuring and drawing carries a
' trailing space.
Imports System.Windows.Forms

Imports System.Drawing
Imports Dalletro.Forms.Common
Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Rendering
Imports System.Drawing.Drawing2D

Namespace Widgets.Ribbon

<Widget(True)> _
<System.Drawing.ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "ribbonbutton.png")> _
Public Class RibbonButton
    Inherits SplitButton

    Public Sub New()
        MyBase.New()
        Me.bShowBorder = True
    End Sub

    ''' <summary>
    ''' Point.Empty means no arrow is drawn; the value is set by CalculateBounds.
    ''' </summary>
    Protected oArrowLocation As Point

    <Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' With the image above the text, the width is the wider of image and text plus padding and
    ''' margins, and the height is fixed at 10. With the image before the text, the widths add and
    ''' the height is the taller of the two plus padding and margins; for example, a 16x16 image,
    ''' 40x13 text and horizontal and vertical padding and margins of 4 each give 64x24. Any other
    ''' relation gives 20x20.
    ''' </summary>
    Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
        Dim szImg As New Size(0, 0)
        If Me.Image IsNot Nothing Then szImg = Me.Image.Size

        Dim szText As Size = TextRenderer.MeasureText(Me.TextToRender, Me.Font)

        Select Case Me.oRelation
            Case TextImageRelation.ImageAboveText
                Return New Size(Math.Max(szImg.Width, szText.Width) + Me.oPadding.Horizontal + Me.oMargin.Horizontal, 10)
            Case TextImageRelation.ImageBeforeText
                Return New Size(szImg.Width + szText.Width + Me.oPadding.Horizontal + Me.oMargin.Horizontal, Math.Max(szImg.Height, szText.Height) + Me.oPadding.Vertical + Me.oMargin.Vertical)
            Case Else
                Return New Size(20, 20)
        End Select

    End Function

    ''' <summary>
    ''' For a button with an image that is not above its text, the badge is 16 px tall, vertically
    ''' centred and starts at the image's horizontal centre, with a width of the key text plus 2.
    ''' For example, a 22 px high button at Y 100 in surface coordinates gives a top of 103.
    ''' </summary>
    Friend Overrides Function GetQuickAccessKeyBounds() As Rectangle
        If Me.oImage IsNot Nothing AndAlso Me.oRelation <> TextImageRelation.ImageAboveText Then
            Dim lWidth As Integer = TextRenderer.MeasureText(Me.QuickAccessKey, Me.Font).Width + 2
            Dim rec As Rectangle = Me.BoundsInSurface
            Return New Rectangle(rec.Left + (Me.oImageBounds.Left + Me.oImageBounds.Width \ 2), rec.Top + rec.Height \ 2 - 8, lWidth, 16)
        Else
            Return MyBase.GetQuickAccessKeyBounds()
        End If
    End Function

    Friend Overrides Function GetKeyTipPosition() As KeyTipPosition
        ' Large buttons (image above text) put their key tip at position C; all others use the
        ' base position.
        If Me.oRelation = TextImageRelation.ImageAboveText Then
            Return KeyTipPosition.C
        Else
            Return MyBase.GetKeyTipPosition()
        End If
    End Function

    ''' <summary>
    ''' Because both GetPreferedSize and drawing use this text, the preferred size already includes
    ''' the extra space when a popup is attached.
    ''' </summary>
    Private Function TextToRender() As String
        If Me.oPopup Is Nothing Then
            Return Me.Text
        Else
            Return Me.Text & " "
        End If
    End Function

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        Dim clr As Color

        ' An empty or transparent fore colour falls back to the renderer's colours: light on a
        ' status bar, dark everywhere else.
        If Me.oForeColor = Color.Empty OrElse Me.oForeColor = Color.Transparent Then
            If Me.oContainer IsNot Nothing AndAlso TypeOf Me.oContainer Is StatusBar Then
                clr = e.Renderer.LightForeColor
            Else
                clr = e.Renderer.DarkForeColor
            End If
        Else
            clr = Me.oForeColor
        End If


        If Me.Image IsNot Nothing Then
            DrawingHelpers.DrawImage(e.Graphics, Me.Image, Me.oImageBounds, ContentAlignment.MiddleCenter, Me.IsInheritedEnabled)
        End If

        If Font IsNot Nothing Then
            Dim tRec As Rectangle = Me.oTextBounds
            ' When the button or any ancestor is disabled, the text is drawn gray whatever the
            ' fore colour; both calls keep the graphics transform and clip.
            If Me.IsInheritedEnabled Then
                TextRenderer.DrawText(e.Graphics, Me.TextToRender, Me.Font, tRec, clr, DrawingHelpers.ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
            Else
                TextRenderer.DrawText(e.Graphics, Me.TextToRender, Me.Font, tRec, Color.Gray, DrawingHelpers.ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.PreserveGraphicsClipping)
            End If

        End If

        If Me.oArrowLocation <> Point.Empty Then
            ' The glyph brush follows the inherited enabled state, just as the text colour does.
            DrawingHelpers.DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(Me.IsInheritedEnabled), Me.oArrowLocation, DrawingHelpers.GlyphType.SmallDownArrow)
        End If
    End Sub

    ''' <summary>
    ''' A button with a drop-down gets its arrow: centred on the bottom line of a large button
    ''' (image above text, where TextToRender leaves that line its trailing space), 8 px in from
    ''' the right edge and level with the middle of a small one.
    ''' </summary>
    Protected Overrides Sub CalculateBounds()
        MyBase.CalculateBounds()
        If Me.oPopup Is Nothing Then
            Me.oArrowLocation = Point.Empty
        ElseIf Me.oRelation = TextImageRelation.ImageAboveText Then
            Me.oArrowLocation = New Point(Me.oBoundsWithoutPadding.Left + Me.oBoundsWithoutPadding.Width \ 2 - 2, Me.oBoundsWithoutPadding.Bottom - 7)
        Else
            ' For a small button, with bounds-without-padding top 4 and height 14, the arrow lands
            ' at Y 10.
            Me.oArrowLocation = New Point(Me.oBoundsWithoutMargins.Right - 8, Me.oBoundsWithoutPadding.Top + Me.oBoundsWithoutPadding.Height \ 2 - 1)
        End If
    End Sub

    Public Overrides ReadOnly Property CanFocus() As Boolean
        Get
            Return False
        End Get
    End Property

End Class

End Namespace
