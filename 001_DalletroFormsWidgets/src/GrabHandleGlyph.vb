' Draws one of eight small square resize handles around a selected widget on the designer's
' adorner layer, and reports the matching resize cursor when the mouse is over it. The handle
' square is recomputed on every Bounds call from the widget's surface bounds, shifted into
' adorner-window coordinates, so it follows the widget with no cached position. GetHitTest and
' Paint both read Bounds. A non-null cursor from GetHitTest lets the behavior service route mouse
' input to the Behavior passed to the constructor.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design.Behavior
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Design

Friend NotInheritable Class GrabHandleGlyph
    Inherits Glyph
    ''' <summary>
    ''' Taken from the designer at construction. Bounds reads its BoundsInSurface and HostSurface on
    ''' every call.
    ''' </summary>
    Private m_widget As WidgetBase
    Private m_behaviorService As BehaviorService
    Private m_grabHandle As GrabHandleType
    Private m_designer As WidgetBaseDesigner
    ''' <summary>
    ''' True selects the white-to-light-blue gradient look in Paint; False selects a solid dark blue
    ''' fill with a white outline.
    ''' </summary>
    Private m_primary As Boolean

    Public Sub New(ByVal service As BehaviorService, ByVal designer As WidgetBaseDesigner, ByVal grabHandle As GrabHandleType, ByVal glyphBehavior As System.Windows.Forms.Design.Behavior.Behavior, ByVal primary As Boolean)
        MyBase.New(glyphBehavior)
        m_behaviorService = service
        m_widget = designer.AssociatedWidget
        m_designer = designer
        m_grabHandle = grabHandle
        m_primary = primary
    End Sub

    Public Function GetWidget() As WidgetBase
        Return m_widget
    End Function

    Public Function GetHandleType() As GrabHandleType
        Return m_grabHandle
    End Function

    Public Function GetDesigner() As WidgetBaseDesigner
        Return m_designer
    End Function

    ''' <summary>
    ''' Each handle is a 7x7 square centred on a corner or edge midpoint, because the -3 offset puts
    ''' that point on the square's fourth pixel. Example: a widget at adorner X 100 with width 50
    ''' gives centerX 125, and a MiddleTop square from X 122 to 128.
    ''' </summary>
    Public Overrides ReadOnly Property Bounds() As Rectangle
        Get
            Dim centerX, centerY As Integer
            Dim rect As Rectangle = m_widget.BoundsInSurface
            ' Glyphs paint and hit-test in adorner-window coordinates, so the surface rectangle is
            ' shifted by the host surface's offset within that window.
            rect.Offset(m_behaviorService.ControlToAdornerWindow(m_widget.HostSurface))
            ' Width / 2 is floating division and CInt rounds half to even. Left 100 with width 51
            ' gives 125.5, which rounds to 126.
            centerX = CInt(rect.Left + rect.Width / 2)
            centerY = CInt(rect.Top + rect.Height / 2)
            ' A handle type not listed here leaves rect as the whole widget rectangle.
            Select Case m_grabHandle
                Case GrabHandleType.UpperLeft
                    rect = New Rectangle(rect.Left - 3, rect.Top - 3, 7, 7)
                Case GrabHandleType.UpperRight
                    rect = New Rectangle(rect.Right - 3, rect.Top - 3, 7, 7)
                Case GrabHandleType.MiddleTop
                    rect = New Rectangle(centerX - 3, rect.Top - 3, 7, 7)
                Case GrabHandleType.MiddleRight
                    rect = New Rectangle(rect.Right - 3, centerY - 3, 7, 7)
                Case GrabHandleType.LowerRight
                    rect = New Rectangle(rect.Right - 3, rect.Bottom - 3, 7, 7)
                Case GrabHandleType.MiddleBottom
                    rect = New Rectangle(centerX - 3, rect.Bottom - 3, 7, 7)
                Case GrabHandleType.LowerLeft
                    rect = New Rectangle(rect.Left - 3, rect.Bottom - 3, 7, 7)
                Case GrabHandleType.MiddleLeft
                    rect = New Rectangle(rect.Left - 3, centerY - 3, 7, 7)
            End Select
            Return rect
        End Get
    End Property

    ''' <summary>
    ''' Corners get diagonal cursors (NWSE for upper-left and lower-right, NESW for the other two)
    ''' and edge midpoints get straight ones. Nothing, returned outside the square or for an
    ''' unlisted type, means this glyph was not hit.
    ''' </summary>
    Public Overrides Function GetHitTest(ByVal p As Point) As Cursor
        If Bounds.Contains(p) Then
            Select Case m_grabHandle
                Case GrabHandleType.UpperLeft
                    Return Cursors.SizeNWSE
                Case GrabHandleType.UpperRight
                    Return Cursors.SizeNESW
                Case GrabHandleType.MiddleTop
                    Return Cursors.SizeNS
                Case GrabHandleType.MiddleRight
                    Return Cursors.SizeWE
                Case GrabHandleType.LowerRight
                    Return Cursors.SizeNWSE
                Case GrabHandleType.MiddleBottom
                    Return Cursors.SizeNS
                Case GrabHandleType.LowerLeft
                    Return Cursors.SizeNESW
                Case GrabHandleType.MiddleLeft
                    Return Cursors.SizeWE
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The same rounded polygon, built from the handle square, is both filled and outlined.
    ''' </summary>
    Public Overrides Sub Paint(ByVal pe As PaintEventArgs)
        Dim points As Point() = Dalletro.Forms.Common.DrawingHelpers.GetOnePixRoundedPolygon(Bounds)
        If m_primary Then
            ' The gradient spans the handle square diagonally. The brush is created per paint and
            ' disposed after the fill, while the stock Pens and Brushes are shared and are not
            ' disposed.
            Using gradientBrush As New LinearGradientBrush(Bounds, Color.White, Color.LightBlue, LinearGradientMode.ForwardDiagonal)
                pe.Graphics.FillPolygon(gradientBrush, points)
            End Using
            pe.Graphics.DrawPolygon(Pens.DarkBlue, points)
        Else
            pe.Graphics.FillPolygon(Brushes.DarkBlue, points)
            pe.Graphics.DrawPolygon(Pens.White, points)
        End If
    End Sub
End Class
