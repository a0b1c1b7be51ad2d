' Draws a toolbar button on top of SplitButton that shows an image, text or both, plus a small
' down arrow when a split style is set, and also a fixed-size separator. GetPreferedSize measures
' the same parts that OnDrawForeground paints, so the two must change together. Setting
' DisplayStyle asks the owning container to lay out again, and that layout reads the new preferred
' size. Backgrounds and the separator are drawn by the renderer passed in the paint arguments.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Common.DrawingHelpers
Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets
    <ToolboxBitmap(GetType(ToolBarButton), "toolbarbutton.png")> _
    Public Class ToolBarButton
        Inherits SplitButton

        'manage display
        Protected oDisplayStyle As ToolBarButtonDisplayStyle = ToolBarButtonDisplayStyle.Image

        Public Sub New()
            MyBase.New()
            ' Two pixels on each side; with a 16 px image this gives the 20 x 20 DefaultSize.
            Me.Padding = New Padding(2)
            MyBase.bShowBorder = False 'disable the basic drawing of a border on a button

        End Sub

        ''' <summary>
        ''' The display of the toolbar button
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property DisplayStyle() As ToolBarButtonDisplayStyle
            Get
                Return oDisplayStyle
            End Get
            Set(ByVal value As ToolBarButtonDisplayStyle)
                oDisplayStyle = value
                ' Without a container the style is only stored and takes effect at the next
                ' layout.
                If Not oContainer Is Nothing Then
                    oContainer.Layout()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Enable to show the border
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overrides Property ShowBorder() As Boolean
            Get
                ' Buttons inside a Ribbon.ButtonGroup report no border and every other placement
                ' reports one. The setter ignores its value and the property is hidden from the
                ' designer and serialization, so this rule cannot be overridden.
                If TypeOf oContainer Is Ribbon.ButtonGroup Then
                    Return False
                End If
                Return True
            End Get
            Set(ByVal value As Boolean)
                'not implemented
            End Set
        End Property

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As System.Drawing.Size

            ' Eleven pixels are reserved on the right for the drop-down arrow whenever any split
            ' style is active.
            Dim iSplitWidth As Integer = IIf(Me.eSplitButtonStyle <> SplitButtonStyle.None, 11, 0)

            Select Case Me.oDisplayStyle
                Case ToolBarButtonDisplayStyle.Image
                    If Not Me.oImage Is Nothing Then
                        ' Example: a 16 x 16 image, padding 2 and a split style give 16+4+11 = 31
                        ' by 16+4 = 20.
                        Return New Size(Me.oImage.Width + Me.oPadding.Horizontal + iSplitWidth, Me.oImage.Height + Me.oPadding.Vertical)
                    Else
                        ' Without an image a 16 x 16 space is reserved.
                        Return New Size(16 + Me.oPadding.Horizontal + iSplitWidth, 16 + Me.oPadding.Vertical)
                    End If
                Case ToolBarButtonDisplayStyle.Text
                    Dim iSize As Size = TextRenderer.MeasureText(Me.sText, Me.Font)
                    Return New Size(iSize.Width + Me.oPadding.Horizontal + iSplitWidth, iSize.Height + Me.oPadding.Vertical)
                Case ToolBarButtonDisplayStyle.ImageAndText
                    Dim iSizeText As Size = TextRenderer.MeasureText(Me.sText, Me.Font)
                    If Not Me.oImage Is Nothing Then
                        ' Image, a 2 px gap and the text sit side by side, and the height follows
                        ' the image only. Example: a 16 px image, padding 2, text 40 wide and no
                        ' split give 16+4+2+40 = 62 by 20.
                        Return New Size(Me.oImage.Width + Me.oPadding.Horizontal + 2 + iSizeText.Width + iSplitWidth, Me.oImage.Height + Me.oPadding.Vertical)
                    Else
                        Return New Size(16 + Me.oPadding.Horizontal + 2 + iSizeText.Width + iSplitWidth, 16 + Me.oPadding.Vertical)
                    End If
            End Select

        End Function

        ''' <summary>
        ''' Draw the foreground
        ''' </summary>
        ''' <param name="e">Arguments</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

            Select Case Me.oDisplayStyle

                Case ToolBarButtonDisplayStyle.Image

                    ' A missing image is replaced by an embedded resource from WidgetBase's
                    ' assembly, which is loaded and disposed on every paint.
                    If Me.oImage Is Nothing Then
                        Using oStream As System.IO.Stream = GetType(WidgetBase).Assembly.GetManifestResourceStream("Images.progress_waiting.png")
                            Using oTmp As Bitmap = Bitmap.FromStream(oStream)

                                ' Each image is drawn at its own pixel size from the top-left of
                                ' oImageBounds, with the alignment and the enabled flag passed to
                                ' DrawImage.
                                DrawImage(e.Graphics, oTmp, New Rectangle(Me.oImageBounds.Left, Me.oImageBounds.Top, oTmp.Width, oTmp.Height), Me.oImageAlign, Me.bEnabled)
                            End Using
                        End Using
                    Else
                        DrawImage(e.Graphics, Me.oImage, New Rectangle(Me.oImageBounds.Left, Me.oImageBounds.Top, Me.oImage.Width, Me.oImage.Height), Me.oImageAlign, Me.bEnabled)
                    End If

                Case ToolBarButtonDisplayStyle.Text

                    ' Enabled text is black and disabled text gray.
                    ' PreserveGraphicsTranslateTransform keeps any translation set on the
                    ' Graphics, so the text lands in the same space as the image.
                    If Me.bEnabled = True Then
                        TextRenderer.DrawText(e.Graphics, Me.sText, Me.Font, Me.oTextBounds, Color.Black, ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform)
                    Else
                        TextRenderer.DrawText(e.Graphics, Me.sText, Me.Font, Me.oTextBounds, Color.Gray, ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform)
                    End If

                Case ToolBarButtonDisplayStyle.ImageAndText

                    If Me.oImage Is Nothing Then
                        Using oStream As System.IO.Stream = GetType(WidgetBase).Assembly.GetManifestResourceStream("Images.progress_waiting.png")
                            Using oImg As Bitmap = Bitmap.FromStream(oStream)
                                DrawImage(e.Graphics, oImg, New Rectangle(Me.oImageBounds.Left, Me.oImageBounds.Top, oImg.Width, oImg.Height), Me.oImageAlign, Me.bEnabled)
                            End Using
                        End Using
                    Else
                        DrawImage(e.Graphics, Me.oImage, New Rectangle(Me.oImageBounds.Left, Me.oImageBounds.Top, Me.oImage.Width, Me.oImage.Height), Me.oImageAlign, Me.bEnabled)
                    End If

                    If Me.bEnabled = True Then
                        TextRenderer.DrawText(e.Graphics, Me.sText, Me.Font, Me.oTextBounds, Color.Black, ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform)
                    Else
                        TextRenderer.DrawText(e.Graphics, Me.sText, Me.Font, Me.oTextBounds, Color.Gray, ContentAlignment2TextFormatFlag(Me.oTextAlign) Or TextFormatFlags.PreserveGraphicsTranslateTransform)
                    End If


            End Select

            '
            'arrow
            '
            If Me.eSplitButtonStyle <> SplitButtonStyle.None Then
                ' Example: a padded area starting at 2 with height 16 gives a middle of 10, so the
                ' glyph is placed at y 9, eight pixels left of the right edge inside the margins.
                Dim iMiddleHeight As Integer = CInt(oBoundsWithoutPadding.Top + oBoundsWithoutPadding.Height / 2)
                ' The brush is chosen from IsInheritedEnabled rather than bEnabled, unlike the
                ' image and text.
                DrawGlyph(e.Graphics, e.Renderer.GetGlyphBrush(CBool(Me.IsInheritedEnabled)), New Point(oBoundsWithoutMargins.Right - 8, iMiddleHeight - 1), GlyphType.SmallDownArrow)
            End If

        End Sub

        ''' <summary>
        ''' Size mode: Auto
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                ' Equals the preferred size of an image-only button with a 16 px image, padding 2
                ' and no split.
                Return New Size(20, 20)
            End Get
        End Property

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' Background drawing is left entirely to the renderer's split-button routine.
            e.Renderer.DrawSplitButtonBackground(e.Graphics, Me)
        End Sub

    End Class

    <ToolboxBitmap(GetType(ToolBarSeparator), "separator.png")> _
    Public Class ToolBarSeparator
        Inherits WidgetBase

        ''' <summary>
        ''' Preferred and default sizes are both a fixed 6 x 5, whatever the content.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As System.Drawing.Size
            Return New Size(6, 5)
        End Function

        ''' <summary>
        ''' Size mode: Auto
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(6, 5)
            End Get
        End Property

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            ' All separator drawing is done by the renderer in the foreground pass.
            e.Renderer.DrawToolBarSeparator(e.Graphics, Me)
        End Sub

    End Class
End Namespace
