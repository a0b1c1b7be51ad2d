' Implements a menu entry and a menu separator for popup menus. A MenuItem reports pointer entry
' and exit to the toolkit's popup manager. On mouse-up it either opens its own sub-popup to its
' right or, when it sits inside a Popup, runs DoAction and closes every open popup. Sizing and
' painting share one layout: a 20-pixel check frame around a 16-pixel icon on the left, text from
' x = 25, an optional description line under a bold title, and a right arrow when a sub-popup is
' attached. MenuSeparator is an unfocusable row 3 pixels high, painted as one gray line.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports Dalletro.Forms.Common
#End Region

Namespace Widgets

<Widget(True)> _
Public Class MenuItem
	Inherits ToolBarButton

	#Region "Fields"
	Protected sDescription As String
	Protected oCheckBounds As Rectangle
	#End Region

	#Region "Constructors"
	Public Sub New(_Text As String)
		Me.New()
		sText = _Text
	End Sub

	Public Sub New()
		' The base border flag is forced on here, and the ShowBorder override below keeps
		' reporting True whatever is assigned.
		bShowBorder = True
	End Sub
	#End Region

	#Region "Properties"
	Public Overrides ReadOnly Property CanFocus() As Boolean
		Get
			Return True
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property CheckBounds() As Rectangle
		Get
			Return oCheckBounds
		End Get
	End Property

	''' <summary>
	''' Designer serialization hook: the description is written out only when it holds text.
	''' </summary>
	Protected Function ShouldSerializeDescription() As Boolean
		Return String.IsNullOrEmpty(sDescription) = False
	End Function

	Public Overridable Property Description() As String
		Get
			Return sDescription
		End Get
		Set (value As String)
			' Assigning the same text returns early so no size recalculation is requested; any
			' real change goes through PreferedSizeChanging because the description adds a line to
			' the item's height.
			If value = sDescription Then
				Return
			End If

			sDescription = value
			PreferedSizeChanging()
		End Set
	End Property

	''' <summary>
	''' For MenuItem it will allways be True
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Overloads Property ShowBorder() As Boolean
		Get
			Return True
		End Get
		Set (value As Boolean)
		End Set
	End Property
	#End Region

	#Region "Methods"
	Protected Friend Overrides Sub OnMouseEnter()
		MyBase.OnMouseEnter()

		ToolkitManager.GetInstance.PopupManager.OnMenuItemMouseEnter(Me)
	End Sub

	Protected Friend Overrides Sub OnMouseLeave()
		MyBase.OnMouseLeave()

		ToolkitManager.GetInstance.PopupManager.OnMenuItemMouseLeave(Me)
	End Sub

	''' <summary>
	''' Width is the measured title plus 27 pixels for the left column and margins, and height is a
	''' fixed 22. Example without a description: a title 60 wide on an item with a sub-popup gives
	''' 60 + 12 + 27 = 99 by 22.
	''' </summary>
	Public Overrides Function GetPreferedSize( _
			g As Graphics) As Size
		' compute size with visible content.
		Dim oRealSize, oTextSize As Size

		oRealSize = TextRenderer.MeasureText(sText, Me.Font)

		If String.IsNullOrEmpty(sDescription) = False Then
			' With a description, the wider of title and description sets the width, and the
			' description's height is added to 22. Example: title 60 and description 150 by 13
			' give 177 by 35. This branch returns before the 12 arrow pixels are added.
			oTextSize = TextRenderer.MeasureText(sDescription, _
					Me.Font, New Size(200, 10))

			Return New Size _
			With {
				.Width = Math.Max(oRealSize.Width, oTextSize.Width) + 27,
				.Height = 22 + oTextSize.Height
			}
		End If

		If oPopup IsNot Nothing Then
			oRealSize.Width += 12
		End If

		Return New Size With {.Width = oRealSize.Width + 27, .Height = 22}
	End Function

	''' <summary>
	''' The check box frames the 16-pixel icon drawn at (3, 3), 2 pixels around it.
	''' </summary>
	Protected Overrides Sub CalculateBounds()
		MyBase.CalculateBounds()
		oCheckBounds = New Rectangle(oBounds.Left + 1, oBounds.Top + 1, 20, 20)
	End Sub

	''' <summary> has popup to show ! </summary>
	Friend Function HasPopup() As Boolean
		Return Me.oPopup IsNot Nothing
	End Function

	''' <summary>
	''' Hook for subclasses: OnMouseUp calls it when an item without a sub-popup is released inside
	''' a Popup, just before all popups are hidden.
	''' </summary>
	Protected Overridable Sub DoAction()

	End Sub

	''' <summary>
	''' The caller must have checked that oPopup is set. The popup opens at the screen position of
	''' the item's top-right corner and projects to the right; if it is already shown, nothing
	''' happens.
	''' </summary>
	Friend Overridable Sub ShowPopupMenu()
		If (oPopup.IsShown = False) Then
			oPopup.ShowPopup(HostSurface.PointToScreen( _
					New Point(BoundsInSurface.Right, BoundsInSurface.Top)), HostSurface.Handle, True, PopupProjection.Right)
		End If
	End Sub

    Protected Friend Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' do we show popup ?
        If oContainer IsNot Nothing Then
            ' An item with a sub-popup only opens it; DoAction is not run for it.
            If oPopup IsNot Nothing Then
                ShowPopupMenu()
            Else
                ' This local oPopup shadows the field and holds the container cast to Popup, so
                ' the action runs only for items hosted in a Popup.
                Dim oPopup As Popup = TryCast(Me.oContainer, Popup)
                If oPopup IsNot Nothing Then
                    Me.DoAction()

                    ' hide popup
                    ToolkitManager.GetInstance.PopupManager.HideAllPopups()
                End If
            End If
        End If

        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnDrawBackground(e As PaintWidgetArgs)
        e.Renderer.DrawMenuItemBackground(e.Graphics, Me)
    End Sub

    Protected Overrides Sub OnDrawForeground(e As PaintWidgetArgs)
        ' check mark 
        If (Me.Checked = True) Then
            ' Checked state: the check frame is filled and outlined as a one-pixel rounded polygon
            ' before the tick is drawn over it.
            Using oFillingBrush As New SolidBrush(Color.FromArgb(255, 227, 149))
                e.Graphics.FillPolygon(oFillingBrush, _
                     DrawingHelpers.GetOnePixRoundedPolygon(oCheckBounds))
            End Using

            e.Graphics.DrawPolygon(Pens.Orange, _
                     DrawingHelpers.GetOnePixRoundedPolygon(oCheckBounds))

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using oPen As New Pen(Color.DarkBlue, 1.2F)
                ' The tick runs through three points of the 20 x 20 frame, relative to its
                ' top-left corner: from (6, 9) down to (8, 15), then up to (16, 3).
                e.Graphics.DrawLines(oPen, _
                    New Point() {New Point(oCheckBounds.Left + 6, oCheckBounds.Top + 9), _
                                 New Point(oCheckBounds.Left + 8, oCheckBounds.Bottom - 5), _
                                 New Point(oCheckBounds.Right - 4, oCheckBounds.Top + 3)})
            End Using
            ' Anti-aliasing is switched on only for the tick and reset afterwards, so later
            ' drawing on the same Graphics is not smoothed.
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        End If

        If (String.IsNullOrEmpty(sDescription) = False) Then
            ' These offsets match GetPreferedSize: the bold title sits at Top + 4 and the
            ' description at Top + 20, within the 22-pixel base height plus the description's
            ' height.
            Using oBoldFont As New Font(Me.Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, Me.Text, oBoldFont, _
                    New Point(25, Me.oBounds.Top + 4), _
                    e.Renderer.DarkForeColor, _
                    TextFormatFlags.PreserveGraphicsClipping Or _
                    TextFormatFlags.PreserveGraphicsTranslateTransform)
            End Using

            TextRenderer.DrawText(e.Graphics, sDescription, Me.Font, _
                    New Point(25, Me.oBounds.Top + 20), _
                    e.Renderer.DarkForeColor, _
                    TextFormatFlags.PreserveGraphicsClipping Or _
                    TextFormatFlags.PreserveGraphicsTranslateTransform)
        Else
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, _
                    New Point(25, Me.oBounds.Top + 4), _
                    e.Renderer.DarkForeColor, _
                    TextFormatFlags.PreserveGraphicsClipping Or _
                    TextFormatFlags.PreserveGraphicsTranslateTransform)
        End If

        If oImage IsNot Nothing Then
            ' The icon covers (3, 3) to (19, 19) of the item, inside the check frame, and the
            ' item's enabled flag is handed to the helper.
            DrawingHelpers.DrawImage(e.Graphics, oImage, _
                    New Rectangle(oBounds.Left + 3, oBounds.Top + 3, 16, 16), _
                    ContentAlignment.TopLeft, Me.bEnabled)
        End If

		' popup ?
		If oPopup IsNot Nothing Then
			Using oBrush As New SolidBrush(e.Renderer.DarkForeColor)
				' The sub-popup arrow is centred vertically 8 pixels from the right edge, inside
				' the 12 pixels GetPreferedSize adds for it.
				DrawingHelpers.DrawGlyph(e.Graphics, oBrush, _
						New Point(oBounds.Right - 8, CInt(oBounds.Top + oBounds.Height / 2)), _
						DrawingHelpers.GlyphType.RightArrow)
			End Using
		End If
	End Sub
	#End Region
End Class

<Widget(True)> _
Public Class MenuSeparator
	Inherits WidgetBase

	#Region "Constructor"
	Public Sub New()
	End Sub
	#End Region

	#Region "Properties"
	Public Overrides Function GetPreferedSize( _
			g As Drawing.Graphics) As Drawing.Size
		' The fixed 3-pixel height leaves room for the one-pixel line drawn at Top + 1.
		Return New Size(22, 3)
	End Function

	Public Overrides ReadOnly Property CanFocus() As Boolean
		Get
			Return False
		End Get
	End Property
	#End Region

	#Region "Methods"
	Protected Overloads Overrides Sub OnDrawBackground( _
			e As PaintWidgetArgs)
		' The line starts 26 pixels in, past the column where item text begins at x = 25, and
		' stops 3 pixels before the right edge.
		e.Graphics.DrawLine(Pens.LightGray, _
					Me.oBounds.Left + 26, Me.oBounds.Top + 1, _
                    Me.oBounds.Right - 3, Me.oBounds.Top + 1)
	End Sub
	#End Region
End Class
End Namespace
