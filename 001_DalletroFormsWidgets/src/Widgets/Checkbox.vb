' Extends the button into a check box that draws a 13 px box, or in image mode one of three state
' images, to the left of its text. Layout places the box with FigureOutCheckRect and moves the
' text bounds to the right of it. The preferred size adds the box to the text size. A left press
' cycles CheckState, and the Checked setter writes the same state; each change repaints and raises
' CheckedChanged. The button's renderer animation and background are replaced by a plain repaint
' and no background at all.
Imports System.ComponentModel
Imports Dalletro.Forms.Common

Namespace Widgets

    <ToolboxBitmap(GetType(ToolboxImages), "checkbox-icon.png"), DefaultEvent("CheckedChanged")> _
    Partial Public Class Checkbox
        Inherits Button

        ''' <summary>
        ''' Unlike the plain button, a check box sizes itself to its content by default.
        ''' </summary>
        Public Sub New()
            bAutoSize = True
        End Sub

        ''' <summary>
        ''' Filled by FigureOutCheckRect during GetPreferedSize and InternalLayout. It is read for
        ''' drawing and for the key tip position.
        ''' </summary>
        Protected oCheckRect As Rectangle

        ''' <summary>
        ''' Affects only the click cycle. Setting CheckState to Indeterminate directly works whether
        ''' this is set or not.
        ''' </summary>
        Protected bThreeState As Boolean = False

        Protected oCheckState As CheckState = CheckState.Unchecked

        ''' <summary>
        ''' Image mode also needs at least one image to be set. Without one, the box stays the drawn
        ''' 13 px square.
        ''' </summary>
        Protected bUseImages As Boolean = False
        Protected oIndeterminateImage As Bitmap
        Protected oCheckedImage As Bitmap
        Protected oUncheckedImage As Bitmap

        <DefaultValue(GetType(Boolean), "False")> _
        Public Property UseImages() As Boolean
            Get
                Return bUseImages
            End Get
            Set(ByVal value As Boolean)
                If Not value = bUseImages Then
                    bUseImages = value
                    ' Layout is needed because the box size switches between 13x13 and the largest
                    ' image size.
                    Layout()
                End If
            End Set
        End Property

        Public Property IndeterminateImage() As Bitmap
            Get
                Return oIndeterminateImage
            End Get
            Set(ByVal value As Bitmap)
                oIndeterminateImage = value
                ' Outside image mode the image does not change the box, so no layout is needed.
                If bUseImages Then
                    Layout()
                End If
            End Set
        End Property

        Public Property CheckedImage() As Bitmap
            Get
                Return oCheckedImage
            End Get
            Set(ByVal value As Bitmap)
                oCheckedImage = value
                If bUseImages Then
                    Layout()
                End If
            End Set
        End Property

        Public Property UncheckedImage() As Bitmap
            Get
                Return oUncheckedImage
            End Get
            Set(ByVal value As Bitmap)
                oUncheckedImage = value
                If bUseImages Then
                    Layout()
                End If
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property CheckRect() As Rectangle
            Get
                Return oCheckRect
            End Get
        End Property

        Public Property CheckState() As CheckState
            Get
                Return oCheckState
            End Get
            Set(ByVal value As CheckState)
                ' Repaint and CheckedChanged happen only on a real change, so setting the same
                ' state again raises nothing.
                If Not value = oCheckState Then
                    oCheckState = value
                    Invalidate()
                    RaiseEvent CheckedChanged()
                End If
            End Set
        End Property

        <DefaultValue(GetType(Boolean), "False")> _
        Public Property ThreeState() As Boolean
            Get
                Return bThreeState
            End Get
            Set(ByVal value As Boolean)
                ' Changing it leaves the current state alone, so a box that is already
                ' Indeterminate stays that way until it is clicked.
                bThreeState = value
            End Set
        End Property

        Public Event CheckedChanged()

        <Bindable(True), DefaultValue(GetType(Boolean), "False")> _
        Public Overrides Property [Checked]() As Boolean
            Get
                ' Indeterminate counts as checked here.
                Return oCheckState <> CheckState.Unchecked
            End Get
            Set(ByVal newValue As Boolean)
                ' Indeterminate already reads as True, so setting True on an indeterminate box
                ' changes nothing. Setting False makes it Unchecked.
                If Not newValue = [Checked] Then
                    oCheckState = IIf(newValue, CheckState.Checked, CheckState.Unchecked)
                    RaiseEvent CheckedChanged()
                    Invalidate()
                End If
            End Set
        End Property

        Private Function hasIndeterminate() As Boolean
            Return Not oIndeterminateImage Is Nothing
        End Function

        Private Function hasChecked() As Boolean
            Return Not oCheckedImage Is Nothing
        End Function

        Private Function hasUnchecked() As Boolean
            Return Not oUncheckedImage Is Nothing
        End Function

        Friend Overrides Function GetQuickAccessKeyBounds() As Rectangle
            ' The key tip is the text width plus 2 px wide and 16 px tall. Its left edge sits at
            ' the box centre and its middle at the widget's vertical middle. Example: left 10, top
            ' 20, height 24, box left 3 and width 14 give x = 10 + 3 + 7 = 20 and y = 20 + 12 - 8
            ' = 24.
            Dim width As Integer = TextRenderer.MeasureText(QuickAccessKey, Me.Font).Width + 2

            With BoundsInSurface
                Return New Rectangle(.Left + oCheckRect.Left + (oCheckRect.Width / 2), .Top + (.Height / 2) - 8, width, 16)
            End With
        End Function

        Private Function getImagesSize() As Size
            Dim indeterminateSize As Size = New Size(0, 0)
            Dim checkedSize As Size = New Size(0, 0)
            Dim uncheckedSize As Size = New Size(0, 0)
            Dim imageSize As Size = New Size(0, 0)

            If Not oIndeterminateImage Is Nothing Then
                indeterminateSize = New Size(oIndeterminateImage.Width, oIndeterminateImage.Height)
            End If
            If Not oCheckedImage Is Nothing Then
                checkedSize = New Size(oCheckedImage.Width, oCheckedImage.Height)
            End If
            If Not oUncheckedImage Is Nothing Then
                uncheckedSize = New Size(oUncheckedImage.Width, oUncheckedImage.Height)
            End If

            ' A missing image counts as 0x0, and the width and height maxima are taken separately.
            ' Example: checked 16x12 and unchecked 14x14 give 16x14.
            indeterminateSize = New Size(Math.Max(indeterminateSize.Width, checkedSize.Width), Math.Max(indeterminateSize.Height, checkedSize.Height))

            imageSize = New Size(Math.Max(indeterminateSize.Width, uncheckedSize.Width), Math.Max(indeterminateSize.Height, uncheckedSize.Height))

            Return imageSize
        End Function

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            ' The base measures the text first. The box is placed afterwards, so its size is
            ' current for the sum.
            Dim textSize As Size = MyBase.GetPreferedSize(g)
            FigureOutCheckRect()

            ' Width adds the box and the 3 px gap. Height is the larger of the text height and the
            ' box plus vertical padding and margins. Example: text 50x20, a 13 px box, padding 2+2
            ' and no margin give 66 x max(20, 17) = 66x20.
            Return New Size(textSize.Width + oCheckRect.Width + 3, Math.Max(textSize.Height, oCheckRect.Height + oPadding.Vertical + oMargin.Vertical))
        End Function

        ''' <summary>
        ''' Places the box at the left of the bounds without padding, centred vertically: 13x13
        ''' when drawn, or the size of the largest state image in image mode.
        ''' </summary>
        Private Sub FigureOutCheckRect()
            ' Image mode with no image set keeps this 13 px default.
            Dim oSize As Size = New Size(13, 13)
            If bUseImages AndAlso (hasIndeterminate() OrElse hasChecked() OrElse hasUnchecked()) Then
                oSize = getImagesSize()
            End If
            ' The vertical centring is rounded by CInt. Example: top 4, height 20 and a 13 px box
            ' give 4 + 3.5, which rounds to 8.
            oCheckRect = New Rectangle(oBoundsWithoutPadding.Left, CInt(oBoundsWithoutPadding.Top + (oBoundsWithoutPadding.Height - oSize.Height) / 2), oSize.Width, oSize.Height)
        End Sub

        ''' <summary>
        ''' The box is placed once the bounds are laid out; the text starts after the box and its 3 px
        ''' gap.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            MyBase.InternalLayout(g)
            FigureOutCheckRect()
            ' The right edge of the text stays where it was. Example: box right 16 and text right
            ' 100 give left 19 and width 81.
            oTextBounds = New Rectangle(oCheckRect.Right + 3, oTextBounds.Top, oTextBounds.Right - oCheckRect.Right - 3, oTextBounds.Height)
        End Sub

        Protected Sub DrawCheckBox(ByVal e As PaintWidgetArgs)
            ' In image mode, a state without an image draws nothing; there is no fallback to the
            ' renderer's box. bEnabled is passed through to the image drawing.
            If bUseImages Then
                Select Case CheckState
                    Case CheckState.Checked
                        If Not oCheckedImage Is Nothing Then
                            DrawingHelpers.DrawImage(e.Graphics, oCheckedImage, oCheckRect, ContentAlignment.TopLeft, bEnabled)
                        End If
                    Case CheckState.Indeterminate
                        If Not oIndeterminateImage Is Nothing Then
                            DrawingHelpers.DrawImage(e.Graphics, oIndeterminateImage, oCheckRect, ContentAlignment.TopLeft, bEnabled)
                        End If
                    Case CheckState.Unchecked
                        If Not oUncheckedImage Is Nothing Then
                            DrawingHelpers.DrawImage(e.Graphics, oUncheckedImage, oCheckRect, ContentAlignment.TopLeft, bEnabled)
                        End If
                End Select
            Else
                e.Renderer.DrawCheckBox(e.Graphics, Me, 255)
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' The button's handling runs first. It sets the Pressed state, and raises the click
            ' when bRaiseClickOnMouseDown is True.
            MyBase.OnMouseDown(e)

            If Not IsInheritedEnabled OrElse e.Button <> Windows.Forms.MouseButtons.Left Then
                Return
            End If

            ' The cycle is Unchecked to Checked; Checked to Indeterminate with ThreeState,
            ' otherwise to Unchecked; Indeterminate to Unchecked. Each step goes through
            ' CheckState, so CheckedChanged fires.
            Select Case oCheckState
                Case CheckState.Checked
                    If bThreeState Then
                        CheckState = CheckState.Indeterminate
                    Else
                        CheckState = CheckState.Unchecked
                    End If
                Case CheckState.Unchecked
                    CheckState = CheckState.Checked
                Case Else
                    CheckState = CheckState.Unchecked
            End Select
        End Sub

        Public Overrides Sub QuickActivate()
            ' Simulates a left press at 0,0, so the state cycles and Pressed is set as for a real
            ' press. No release follows, so the click that the button raises on release does not
            ' happen.
            OnMouseDown(New System.Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
        End Sub

        Protected Overrides Sub OnStateChanged(ByVal oChange As Animation.AnimationEvent)
            ' Replaces the button's renderer animation with a plain repaint.
            If IsInheritedEnabled Then
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            ' Image and text are drawn first, then the box on top of them.
            MyBase.OnDrawForeground(e)

            Me.DrawCheckBox(e)
        End Sub

        ''' <summary>
        ''' Left empty, so no button background is painted.
        ''' </summary>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        End Sub


    End Class

End Namespace
