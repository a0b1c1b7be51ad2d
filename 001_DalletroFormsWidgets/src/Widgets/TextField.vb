' A single-line text editing widget drawn on a shared surface, plus the start/length pair it uses
' for its selection. TextField keeps its characters in a TextBuffer, the highlighted range in a
' TextFieldSelection and the insertion point in a Caret. The keyboard, mouse and clipboard
' handlers change those three together, set bNeedCaretVisibility and call Invalidate. The next
' paint then recomputes the horizontal scroll iOffset before it draws. Pixel positions come from
' measuring text prefixes with TextRenderer, so hit testing, caret drawing and scrolling all use
' the same widths. While the field has focus, a 500 ms timer subscription toggles the caret's
' visibility through Notify.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Common

Namespace Widgets

    <Designer(GetType(SizeableWidgetDesigner))> _
    <ToolboxBitmap(GetType(ToolboxImages), "textfield-icon.png"), Widget(True)> _
    Public Class TextField
        Inherits ContainerBase
        Implements ITimerServiceNotifiable

        ''' <summary>
        ''' Holds the characters. Caret and selection indexes into it run from 0 to its Length
        ''' inclusive.
        ''' </summary>
        Protected oBuffer As TextBuffer
        ''' <summary>
        ''' A length of 0 means there is no selection, whatever Start holds.
        ''' </summary>
        Protected oSelection As TextFieldSelection
        ''' <summary>
        ''' oCaret.Position is a character index into oBuffer, from 0 up to oBuffer.Length.
        ''' </summary>
        Protected oCaret As Caret
        ''' <summary>
        ''' Horizontal scroll in pixels. It is subtracted from every measured x, so text to its left
        ''' falls outside the clip. EnsureCaretVisible sets it and assigning Text resets it to 0.
        ''' </summary>
        Protected iOffset As Integer
        ''' <summary>
        ''' Measuring uses these flags, and DrawText paints with the same set, so measured widths
        ''' line up with what is painted.
        ''' </summary>
        Protected Const oTextFormat As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding
        Protected oMeasureSize As Size
        ''' <summary>
        ''' Edits and caret moves set this flag when they may push the caret out of view.
        ''' OnDrawForeground clears it and scrolls, because scrolling needs a Graphics to measure
        ''' with.
        ''' </summary>
        Protected bNeedCaretVisibility As Boolean
        ''' <summary>
        ''' Placeholder text, drawn grey while the buffer is empty and the field is unfocused.
        ''' </summary>
        Protected sHelpText As String
        ''' <summary>
        ''' Tells which end of a mouse-drag selection follows the mouse. With Left, Start moves and
        ''' SelectionEnd is the anchor; with Right, Start is the anchor.
        ''' </summary>
        Protected iSelectionDirection As SelectionDirection
        ''' <summary>
        ''' Caret x from the last DrawCaret, kept so InvalidateCaretArea can repaint the blink area
        ''' without measuring again.
        ''' </summary>
        Protected iLastCaretTranslatedPosition As Integer

        ''' <summary>
        ''' Creates the empty buffer, the empty selection and the caret at 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            oBuffer = New TextBuffer()
            oSelection = New TextFieldSelection()
            oCaret = New Caret(Me)
        End Sub

        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(120, 22)
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property DefaultMargin() As System.Windows.Forms.Padding
            Get
                Return New Padding(2)
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                Return New Padding(0)
            End Get
        End Property

        ''' <summary>
        ''' The height is forced to the single-line preferred height and the width is left as given.
        ''' CalculateBounds then derives the inner rectangles from oBounds.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            oBounds.Height = GetPreferedSize(g).Height
            CalculateBounds()
        End Sub

        ''' <summary>
        ''' Font height plus vertical padding and margins plus 6 pixels. For example, font height
        ''' 13, margin 2 on each side and padding 0 give 13 + 0 + 4 + 6 = 23. The width is returned
        ''' unchanged.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            If Font Is Nothing Then
                Return New Size(oBounds.Width, SystemFonts.DefaultFont.Height + oPadding.Vertical + oMargin.Vertical + 6)
            Else
                Return New Size(oBounds.Width, Font.Height + oPadding.Vertical + oMargin.Vertical + 6)
            End If

        End Function


        Public Property HelpText() As String
            Get
                Return sHelpText
            End Get
            Set(ByVal Value As String)
                sHelpText = Value
                Invalidate()
            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                Return oBuffer.AllText
            End Get
            Set(ByVal Value As String)
                ' Assigning the same text does nothing, so the caret, selection and scroll are
                ' kept.
                If Value <> oBuffer.AllText Then
                    ' The selection is dropped, the scroll is reset and the caret goes to the end of
                    ' the new text, which the next paint brings into view.
                    oBuffer.SetText(Value)
                    oSelection.Lenght = 0
                    oCaret.Position = oBuffer.Length
                    iOffset = 0
                    bNeedCaretVisibility = True
                    Invalidate()
                End If
            End Set
        End Property

        Private Function HasHelpTextString() As String
            Return CStr(Not String.IsNullOrEmpty(sHelpText))
        End Function

        Public Overrides Property Margin() As System.Windows.Forms.Padding
            Get
                Return oMargin
            End Get
            Set(ByVal Value As System.Windows.Forms.Padding)
            End Set
        End Property

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawTextFieldBackground(e.Graphics, Me)

            ' The image sits inside the top-right corner, 1 pixel in from the right and top edges
            ' of the margin-free bounds.
            If oImage IsNot Nothing Then
                DrawingHelpers.DrawImage(e.Graphics, oImage, New Rectangle(Me.oBoundsWithoutMargins.Right - oImage.Width - 1, Me.oBoundsWithoutMargins.Top + 1, oImage.Width, oImage.Height), ContentAlignment.MiddleCenter, Me.IsInheritedEnabled)
            End If
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)

            ' Must run before DrawText so that the text and the caret both use the updated
            ' iOffset.
            If bNeedCaretVisibility Then
                bNeedCaretVisibility = False
                EnsureCaretVisible(e.Graphics)
            End If
            ' draw text field without borders

            Dim oSafeClip As RectangleF = e.Graphics.ClipBounds

            e.Graphics.SetClip(Me.oBoundsWithoutPadding)
            DrawText(e.Graphics)

            e.Graphics.SetClip(oSafeClip)
            If bFocused Then
                DrawCaret(e.Graphics)
            End If
        End Sub

        ''' <summary>
        ''' The field has no children in tab order, so tab navigation treats it as a single stop.
        ''' </summary>
        Public Overrides Function GetFirstChildWidgetInTabOrder(ByVal bForward As Boolean) As WidgetBase
            Return Me
        End Function

        Public Overrides Function GetNextWidget(ByVal oStartWidget As WidgetBase, ByVal bForward As Boolean) As WidgetBase
            Return Me
        End Function

        Public Overrides Sub QuickActivate()
            Focus()
        End Sub

        ''' <summary>
        ''' Maps a point to a character index by adding up single-character widths from the left
        ''' until the total passes the point's x. The result is the number of characters wholly to
        ''' the left of the point: 0 left of the text, oBuffer.Length past its end. Example: with 7
        ''' px characters and x = 17, the totals are 7, 14, then 21 &gt; 17, so the result is 2.
        ''' </summary>
        Protected Function GetCharPosAt(ByVal oPt As Point) As Integer
            Dim oP As Point = TranslateMouse(oPt)
            ' Converts to text coordinates: the margin and the 2 px text inset are removed and the
            ' scroll is added back, matching the origin DrawText uses.
            oP.X -= (oMargin.Left + 2 - iOffset)
            Dim iResult As Integer = 0
            Dim iMeasuredWidth As Integer = 0
            Using g As Graphics = oSurface.Graphics
                For t As Integer = 0 To oBuffer.Length - 1
                    iMeasuredWidth += TextRenderer.MeasureText(g, oBuffer.GetCharAt(t), Font, oMeasureSize, oTextFormat).Width
                    If iMeasuredWidth > oP.X Then    ' This char occupy the relative position
                        Exit For
                    End If
                    iResult += 1
                Next
            End Using
            Return iResult
        End Function

        ''' <summary>
        ''' Makes the point relative to the widget's top-left corner.
        ''' </summary>
        Protected Function TranslateMouse(ByVal oPt As Point) As Point
            Return New Point(oPt.X - oBounds.X, oPt.Y - oBounds.Y)
        End Function

        Protected Friend Overrides Sub OnMouseEnter()
            MyBase.OnMouseEnter()
            oSurface.Cursor = Cursors.IBeam
        End Sub

        Protected Friend Overrides Sub OnMouseLeave()
            MyBase.OnMouseLeave()
            oSurface.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' A click drops any selection and puts the caret at the clicked character. A following
        ''' drag in OnMouseMove uses this caret as its anchor.
        ''' </summary>
        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim iPos As Integer = GetCharPosAt(New Point(e.X, e.Y))
            If Not oSelection.IsEmpty Then
                oSelection.Lenght = 0
            End If
            oCaret.Position = iPos
            Invalidate()
        End Sub

        ''' <summary>
        ''' The caret stays where it is. Only the highlighted range changes.
        ''' </summary>
        Public Sub SelectAll()
            oSelection.Start = 0
            oSelection.Lenght = oBuffer.Length
            Invalidate()
        End Sub

        ''' <summary>
        ''' Dragging with the left button extends the selection from an anchor. Example: caret at 3,
        ''' drag to 6 gives Start 3, Length 3, caret 6 and direction Right.
        ''' </summary>
        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)

            If e.Button = MouseButtons.Left Then
                Dim iPos As Integer = GetCharPosAt(New Point(e.X, e.Y))
                ' With no selection, the caret position is the anchor.
                If oSelection.IsEmpty Then
                    If iPos > oCaret.Position Then
                        oSelection.Start = oCaret.Position
                        oSelection.Lenght = iPos - oCaret.Position
                        oCaret.Position = iPos
                        bNeedCaretVisibility = True
                        iSelectionDirection = SelectionDirection.Right
                        Invalidate()
                    ElseIf iPos < oCaret.Position Then
                        oSelection.Start = iPos
                        oSelection.Lenght = oCaret.Position - iPos
                        oCaret.Position = iPos
                        bNeedCaretVisibility = True
                        iSelectionDirection = SelectionDirection.Left
                        Invalidate()
                    End If
                Else
                    ' In the Left direction SelectionEnd is the anchor, and mouse positions past
                    ' it leave the selection unchanged.
                    If iSelectionDirection = SelectionDirection.Left Then
                        If iPos <= oSelection.SelectionEnd Then
                            oCaret.Position = iPos
                            ' Length is set before Start because SelectionEnd is computed from
                            ' Start. Example: Start 2, Length 4 (end 6) and mouse at 1 give Length
                            ' 5, then Start 1.
                            oSelection.Lenght = oSelection.SelectionEnd - iPos
                            oSelection.Start = iPos
                            bNeedCaretVisibility = True
                            Invalidate()
                        End If
                    ElseIf iSelectionDirection = SelectionDirection.Right Then
                        ' While dragging right, Start stays fixed and the length follows the
                        ' mouse. Crossing left of Start flips the direction: the anchor becomes
                        ' SelectionEnd, the fixed end, and Start follows the mouse.
                        If iPos >= oSelection.Start Then
                            oSelection.Lenght = iPos - oSelection.Start
                            oCaret.Position = iPos
                            bNeedCaretVisibility = True
                            Invalidate()
                        Else
                            iSelectionDirection = SelectionDirection.Left
                            ' Length is computed from the old Start before Start moves. Example:
                            ' Start 4, Length 2 and mouse at 1 give Length 3 and Start 1, and 4 is
                            ' now SelectionEnd.
                            oSelection.Lenght = oSelection.Start - iPos
                            oSelection.Start = iPos
                            oCaret.Position = iPos
                            bNeedCaretVisibility = True
                            Invalidate()
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' The x position is the prefix width minus the scroll, plus the left edge of the
        ''' padding-free bounds, plus 1. The line runs from 2 pixels below the top to 3 pixels above
        ''' the bottom. Nothing is drawn during the hidden half of a blink.
        ''' </summary>
        Protected Sub DrawCaret(ByVal g As Graphics)
            ' Draw the caret
            If oCaret.Visible Then

                Dim iTranslatedPosition As Integer = PositionToScreen(g, oCaret.Position) + oBoundsWithoutPadding.Left + 1
                iLastCaretTranslatedPosition = iTranslatedPosition

                g.DrawLine(Pens.Black, iTranslatedPosition, oBoundsWithoutPadding.Top + 2, iTranslatedPosition, oBoundsWithoutPadding.Bottom - 3)
            End If
        End Sub

        ''' <summary>
        ''' Text starts 2 pixels inside the margin-free bounds and is shifted left by iOffset. With
        ''' a selection while focused, it is drawn in three runs: before, highlighted, after. Each
        ''' run is placed after the measured width of the one before it. Example: "hello" with Start
        ''' 1 and Length 3 draws "h", then "ell" on the highlight, then "o".
        ''' </summary>
        Protected Overridable Sub DrawText(ByVal g As Graphics)
            ' Draw the text and highlighted text
            ' An unset ForeColor is drawn black: Windows GDI draws Color.Empty in the device
            ' context's default black, Mono's TextRenderer draws it transparent.
            Dim oForegroundColor As Color = CType(IIf(IsInheritedEnabled, IIf(Me.oForeColor.IsEmpty, Color.Black, Me.oForeColor), Color.Gray), System.Drawing.Color)
            Dim iSelectionWidth As Integer
            Dim oLocation As Point = New Point(oBoundsWithoutMargins.Location)
            oLocation.Y += 2
            oLocation.X -= (iOffset - 2)

            ' The placeholder uses the same origin as the text. The empty buffer then draws
            ' nothing over it.
            If oBuffer.Length = 0 AndAlso Not String.IsNullOrEmpty(sHelpText) AndAlso Not bFocused Then
                TextRenderer.DrawText(g, sHelpText, Me.Font, oLocation, Color.FromArgb(150, 150, 150), TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding)
            End If

            ' An unfocused field draws its selection as plain text.
            If Not oSelection.IsEmpty And bFocused Then
                ' Draw with highlight
                TextRenderer.DrawText(g, oBuffer.GetText(0, oSelection.Start), Me.Font, oLocation, oForegroundColor, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding)
                oLocation.X += TextRenderer.MeasureText(g, oBuffer.GetText(0, oSelection.Start), Me.Font, oMeasureSize, oTextFormat).Width
                iSelectionWidth = TextRenderer.MeasureText(g, oBuffer.GetText(oSelection.Start, oSelection.Lenght), Me.Font, oMeasureSize, oTextFormat).Width
                ' The highlight band is 4 pixels shorter than the padding-free height.
                g.FillRectangle(SystemBrushes.Highlight, oLocation.X, oLocation.Y, iSelectionWidth, oBoundsWithoutPadding.Height - 4)
                TextRenderer.DrawText(g, oBuffer.GetText(oSelection.Start, oSelection.Lenght), Me.Font, oLocation, SystemColors.HighlightText, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding)
                oLocation.X += iSelectionWidth

                ' Draw without highlight
                TextRenderer.DrawText(g, oBuffer.GetText(oSelection.Start + oSelection.Lenght, oBuffer.Length - (oSelection.Start + oSelection.Lenght)), Me.Font, oLocation, oForegroundColor, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding)
            Else
                ' Draw without highlight
                TextRenderer.DrawText(g, oBuffer.GetText(0, oBuffer.Length), Me.Font, oLocation, oForegroundColor, TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.NoPadding)
            End If

        End Sub

        ''' <summary>
        ''' Two cases. If the caret is past the right edge, iOffset becomes the prefix width minus
        ''' the inner width, which puts the caret at the right edge: a prefix of 150 in a 116-wide
        ''' field gives 34. If the caret is left of the visible area, iOffset becomes the prefix
        ''' width, which puts it at the left edge.
        ''' </summary>
        Protected Sub EnsureCaretVisible(ByVal g As Graphics)
            If PositionToScreen(g, oCaret.Position) + oBoundsWithoutPadding.Left + 2 > oBoundsWithoutPadding.Right Then
                Dim iActualWidth As Integer = TextRenderer.MeasureText(oBuffer.GetText(0, oCaret.Position), Me.Font).Width
                iOffset = iActualWidth - oBoundsWithoutPadding.Width
            ElseIf PositionToScreen(g, oCaret.Position) < oBoundsWithoutPadding.Left - oBounds.Left Then
                iOffset = TextRenderer.MeasureText(oBuffer.GetText(0, oCaret.Position), Me.Font).Width
            End If
        End Sub

        ''' <summary>
        ''' Returns the x of a character index relative to the text origin after scrolling. For
        ''' example, index 0 with no scroll gives 0.
        ''' </summary>
        Protected Function PositionToScreen(ByVal g As System.Drawing.Graphics, ByVal iPos As Integer) As Integer
            Return TextRenderer.MeasureText(g, oBuffer.GetText(0, iPos), Me.Font, oMeasureSize, oTextFormat).Width - iOffset
        End Function

        ''' <summary>
        ''' Returns the text with the selected range cut out. Example: "abcdef" with Start 2 and
        ''' Length 2 gives "ab" + "ef".
        ''' </summary>
        Protected Function GetTextWithoutSelection() As String
            If oSelection.Lenght = 0 Then
                Return oBuffer.AllText
            End If
            Return oBuffer.GetText(0, oSelection.Start) + oBuffer.GetText(oSelection.SelectionEnd, oBuffer.Length - oSelection.SelectionEnd)
        End Function


        ''' <summary>
        ''' Typing over a selection replaces it. The caret moves to Start before the insert, so the
        ''' new character lands where the selection began. Always returns True; OnKeyPress ignores
        ''' the result.
        ''' </summary>
        Protected Friend Overridable Function PlaceChar(ByVal e As KeyPressEventArgs) As Boolean
            If Not oSelection.IsEmpty Then
                oBuffer.RemoveAt(oSelection.Start, oSelection.Lenght)
                oSelection.Lenght = 0
                oCaret.Position = oSelection.Start
            End If
            oBuffer.InsertAt(oCaret.Position, e.KeyChar)
            oCaret.Position += 1
            Return True
        End Function

        Protected Friend Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            ' Most control characters, such as Backspace and the codes produced by Ctrl shortcuts,
            ' fail every test here. Those keys are handled in OnKeyDown.
            If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
                ' Tab, Enter and Ctrl+Enter pass the whitespace test, so control characters are
                ' excluded explicitly to keep them out of the single-line buffer.
                If Not Char.IsControl(e.KeyChar) Then ' Handled by form
                    PlaceChar(e)
                    bNeedCaretVisibility = True
                End If
                ' Repaints even when a control character passed the first test and nothing was
                ' inserted.
                Invalidate()
            End If
        End Sub

        Protected Sub Copy()
            ' With no selection, the clipboard is left untouched.
            If Not oSelection.IsEmpty Then
                Clipboard.SetText(oBuffer.GetText(oSelection.Start, oSelection.Lenght))
            End If
        End Sub

        ''' <summary>
        ''' The clipboard text is inserted as a whole and the caret advances by its length. Example:
        ''' caret at 2 and pasting "xyz" leaves the caret at 5.
        ''' </summary>
        Protected Sub Paste()
            If Clipboard.ContainsText Then
                bNeedCaretVisibility = True
                ' The selection is removed first, so a paste replaces it.
                If Not oSelection.IsEmpty Then
                    oBuffer.RemoveAt(oSelection.Start, oSelection.Lenght)
                    oCaret.Position = oSelection.Start
                    oSelection.Lenght = 0
                End If
                oBuffer.InsertAt(oCaret.Position, Clipboard.GetText)
                oCaret.Position += Clipboard.GetText.Length
            End If
        End Sub

        ''' <summary>
        ''' Copies the selection, then deletes it from the buffer and collapses the caret to where
        ''' the selection started.
        ''' </summary>
        Protected Sub Cut()
            If Not oSelection.IsEmpty Then
                Clipboard.SetText(oBuffer.GetText(oSelection.Start, oSelection.Lenght))
                oBuffer.RemoveAt(oSelection.Start, oSelection.Lenght)
                oCaret.Position = oSelection.Start
                oSelection.Lenght = 0
            End If
        End Sub

        ''' <summary>
        ''' The caret shows at once, and the timer then calls Notify every 500 ms to make it blink.
        ''' </summary>
        Protected Friend Overrides Sub OnGotFocus()
            MyBase.OnGotFocus()
            oCaret.Visible = True
            oSurface.SuscribeTimerService(Me, 500)
        End Sub

        ''' <summary>
        ''' The caret is drawn only while bFocused is set, so whatever Visible state it keeps does
        ''' not show after focus is lost.
        ''' </summary>
        Protected Friend Overrides Sub OnLostFocus()
            MyBase.OnLostFocus()
            If oSurface IsNot Nothing Then
                oSurface.UnsuscribeTimerService(Me)
            End If
        End Sub

        ''' <summary>
        ''' Ctrl shortcuts are handled first, then the navigation keys. Both Select blocks run, so
        ''' Ctrl+Left also moves the caret. The widget is repainted after every key.
        ''' </summary>
        Protected Friend Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            If e.Control Then
                Select Case e.KeyCode
                    Case Keys.A
                        SelectAll()
                    Case Keys.C
                        Copy()
                    Case Keys.X
                        Cut()
                    Case Keys.V
                        Paste()
                End Select
            End If

            Select Case e.KeyCode
                Case Keys.Left

                    ' Shift+Left grows or shrinks the selection by one character on the caret's
                    ' side. Example: no selection and caret at 4 give Start 3, Length 1, caret 3.
                    If e.Shift Then
                        If oSelection.IsEmpty Then
                            If oCaret.Position > 0 Then
                                oSelection.Start = oCaret.Position - 1
                                oSelection.Lenght = 1
                            End If
                        Else ' Selection on the right of caret or non selection at all
                            ' A caret right of Start sits at SelectionEnd, so the selection
                            ' shrinks by one from the right.
                            If oCaret.Position > oSelection.Start Then
                                oSelection.Lenght -= 1
                            ElseIf oSelection.Start > 0 Then ' Selection on the left of caret
                                oSelection.Start -= 1
                                oSelection.Lenght += 1
                            End If
                        End If
                    Else
                        oSelection.Lenght = 0
                    End If
                    ' The caret move is separate from the selection change and stops at 0.
                    If oCaret.Position > 0 Then
                        oCaret.Position -= 1
                        bNeedCaretVisibility = True
                    End If
                Case Keys.Right

                    ' Mirrors Shift+Left. Example: no selection and caret at 2 give Start 2,
                    ' Length 1, caret 3.
                    If e.Shift Then
                        If oSelection.IsEmpty Then
                            If oCaret.Position < oBuffer.Length Then
                                oSelection.Start = oCaret.Position
                                oSelection.Lenght = 1
                            End If
                        Else
                            ' Selection on the right of caret or non selection at all
                            If oCaret.Position > oSelection.Start Then
                                If oSelection.SelectionEnd < oBuffer.Length Then
                                    oSelection.Lenght += 1
                                End If
                            Else
                                ' With the caret at Start, the selection shrinks from the left:
                                ' Start moves right and Length drops by one.
                                oSelection.Lenght -= 1
                                oSelection.Start += 1
                            End If
                        End If
                    Else
                        oSelection.Lenght = 0
                    End If
                    If oCaret.Position < oBuffer.Length Then
                        oCaret.Position += 1
                        bNeedCaretVisibility = True
                    End If
                Case Keys.Back
                    ' Without a selection, Backspace deletes the character before the caret. With
                    ' one, it deletes the selection.
                    If oSelection.IsEmpty Then
                        If oCaret.Position > 0 Then
                            oBuffer.RemoveAt(oCaret.Position - 1, 1)
                            oCaret.Position -= 1
                            bNeedCaretVisibility = True
                        End If
                    Else
                        oBuffer.RemoveAt(oSelection.Start, oSelection.Lenght)
                        oCaret.Position = oSelection.Start
                        oSelection.Lenght = 0
                        bNeedCaretVisibility = True
                    End If
                Case Keys.Home
                    ' Shift+Home selects from 0 to the caret and replaces any earlier selection.
                    ' Example: caret at 5 gives Start 0, Length 5, caret 0.
                    If e.Shift Then
                        oSelection.Lenght = oCaret.Position
                        oSelection.Start = 0
                        oCaret.Position = 0
                        bNeedCaretVisibility = True
                    Else
                        If oSelection.Lenght > 0 Then
                            oSelection.Lenght = 0
                        End If
                        oCaret.Position = 0
                        bNeedCaretVisibility = True
                    End If
                Case Keys.Delete
                    ' Delete removes the character after the caret, and the caret stays put.
                    If oSelection.IsEmpty Then
                        If oCaret.Position < oBuffer.Length Then
                            oBuffer.RemoveAt(oCaret.Position, 1)
                            bNeedCaretVisibility = True
                        End If
                    Else
                        oBuffer.RemoveAt(oSelection.Start, oSelection.Lenght)
                        oCaret.Position = oSelection.Start
                        oSelection.Lenght = 0
                        bNeedCaretVisibility = True
                    End If
                Case Keys.End
                    ' Example: with 8 characters and the caret at 3, Shift+End gives Start 3,
                    ' Length 5, caret 8.
                    If e.Shift Then
                        oSelection.Lenght = oBuffer.Length - oCaret.Position
                        oSelection.Start = oCaret.Position
                        oCaret.Position = oBuffer.Length
                        bNeedCaretVisibility = True
                    Else
                        If oSelection.Lenght > 0 Then
                            oSelection.Lenght = 0
                        End If
                        oCaret.Position = oBuffer.Length
                        bNeedCaretVisibility = True
                    End If
            End Select
            Invalidate()
        End Sub

        ''' <summary>
        ''' Every key except a plain Tab goes to the widget, so Tab can move focus. Shift+Tab
        ''' carries the Shift modifier, is not equal to Keys.Tab, and is kept.
        ''' </summary>
        Protected Friend Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If keyData = Keys.Tab Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Each timer tick flips the caret between shown and hidden.
        ''' </summary>
        Public Overridable Sub Notify(ByVal oTimer As System.Windows.Forms.Timer) Implements ITimerServiceNotifiable.Notify
            oCaret.Visible = Not oCaret.Visible
        End Sub

        ''' <summary>
        ''' Builds a 2-pixel-wide rectangle around the last drawn caret x. It is moved from widget
        ''' coordinates to surface coordinates by adding BoundsInSurface's location and subtracting
        ''' oBounds' location. Only that area is invalidated.
        ''' </summary>
        Friend Sub InvalidateCaretArea()
            If oSurface Is Nothing Then Return
            Dim oSurfaceBounds As Rectangle = BoundsInSurface
            Dim oCaretRect As Rectangle = New Rectangle(iLastCaretTranslatedPosition - 1, oBoundsWithoutPadding.Top + 2, 2, oBoundsWithoutPadding.Bottom - 3)
            oCaretRect.Offset(oSurfaceBounds.Location)
            oCaretRect.Offset(0 - oBounds.Left, 0 - oBounds.Top)
            oSurface.Invalidate(oCaretRect)
        End Sub

    End Class

    ''' <summary>
    ''' A plain start/length pair. The setters store values as given, so callers must keep Start +
    ''' Length within the buffer.
    ''' </summary>
    Public Class TextFieldSelection
        Protected iStart As Integer
        Protected iLength As Integer


        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return iLength = 0
            End Get
        End Property

        ''' <summary>
        ''' End is exclusive. Example: Start 2 and Length 3 give 5.
        ''' </summary>
        Public ReadOnly Property SelectionEnd() As Integer
            Get
                Return iStart + iLength
            End Get
        End Property

        Public Property Lenght() As Integer
            Get
                Return iLength
            End Get
            Set(ByVal Value As Integer)
                iLength = Value
            End Set
        End Property

        Public Property Start() As Integer
            Get
                Return iStart
            End Get
            Set(ByVal Value As Integer)
                iStart = Value
            End Set
        End Property


        Public Overrides Function ToString() As String
            Return "Start " & iStart & ", Length " & iLength
        End Function
    End Class
End Namespace
