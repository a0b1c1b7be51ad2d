' A text field that shows a single date, with a 17-pixel drop-down button at its right edge that
' opens a borderless MonthCalendar in a popup window below the field. The calendar and popup host
' are kept for later openings. Double-clicking a day hides the popup and stores that date, and
' every change repaints the text.
Option Strict On
Option Explicit On 

Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Namespace Widgets

<Widget(True)> _
Public Class DateTimePicker
    Inherits TextField


    Private oComboBoxButton As New ComboBoxButton
    ''' <summary>
    ''' Created on the first arrow click and reused afterwards.
    ''' </summary>
    Private oPopupHost As PopupHostSurface
    Private oMonthCalendar As MonthCalendar
    Private oDate As Date


    Public Sub New()
        MyBase.New()
        Add(oComboBoxButton)
        ' Reserves room on the right for the drop-down button so text does not run under it.
        oPadding.Right = SystemInformation.VerticalScrollBarWidth - 1
        oMonthCalendar = New MonthCalendar
        oMonthCalendar.ShowBorder = False
        ' Defaults to today with the time part removed.
        oDate = Now.Date
        AddHandler oComboBoxButton.Click, AddressOf OnArrowClicked
        AddHandler oMonthCalendar.DateDoubleClicked, AddressOf OnDateDoubleClick
    End Sub


    <Bindable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property SelectedDate() As Date
        Get
            Return oDate
        End Get
        Set(ByVal Value As Date)
            If (Value <> oDate) Then
                oDate = Value
                Invalidate()
            End If
        End Set
    End Property

    Private Sub OnDateDoubleClick(ByVal sender As Object, ByVal oDateDoubleClicked As Date)
        oPopupHost.HidePopup()
        ' Assigned directly rather than through SelectedDate, so it repaints even when the same
        ' date is picked again.
        oDate = oDateDoubleClicked
        Invalidate()
    End Sub

    Protected Sub OnArrowClicked(ByVal sender As Object, ByVal e As EventArgs)
        If oPopupHost Is Nothing Then
            oPopupHost = New PopupHostSurface(oMonthCalendar)
            oPopupHost.Size = New Size(10, 10)
        End If
        ' The anchor is the field's bottom-left corner in surface coordinates, moved right by the
        ' left margin and up by the bottom margin, then converted to screen coordinates through
        ' the host surface.
        Dim oLocation As New Point
        Dim oBounds As Rectangle = BoundsInSurface
        oLocation.X = oBounds.Left
        oLocation.Y = oBounds.Bottom
        oLocation.X += oMargin.Left
        oLocation.Y -= oMargin.Bottom
        oPopupHost.Location = Me.oSurface.PointToScreen(oLocation)
        oPopupHost.ShowAnimated(PopupAnimationEffect.FadeIn, True, IntPtr.Zero)
        oPopupHost.ResizeType = PopupResizeType.None
    End Sub

    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        MyBase.InternalLayout(g)
        ' The button is 17 pixels wide, flush with the right edge of the margin-free area and as
        ' tall as it; a margin-free width of 100 with a left margin of 2 puts it at x 85.
        oComboBoxButton.SetBoundsCore(oBoundsWithoutMargins.Width - 17 + oMargin.Left, oMargin.Top, 17, oBoundsWithoutMargins.Height, System.Windows.Forms.BoundsSpecified.All)
    End Sub

    Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            Dim oSize As New Size(120, 24)
            Return oSize
        End Get
    End Property

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        ' CStr of a Date whose time is midnight yields just the date, in the current culture's
        ' short format.
        TextRenderer.DrawText(e.Graphics, CStr(oDate.Date), Me.Font, oBoundsWithoutPadding, ForeColor, TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so timer notifications do nothing for this widget.
    ''' </summary>
    Public Overrides Sub Notify(ByVal oTimer As System.Windows.Forms.Timer)
    End Sub

End Class
End Namespace
