' Shows one TabPage child at a time, stretching every child over the whole switcher and forwarding
' painting, hit testing and mouse input to the active page only. ActivatePage either swaps pages
' at once and lays out again, or hands the old and new page to a PageSwitcherTransition, whose
' percentage OnPaint turns into a horizontal slide. The active page is Nothing until the first
' layout picks the first child or a caller activates one. Child coordinates are relative to the
' switcher, so every forwarding method shifts by the switcher's bounds origin.
Imports System.Windows.Forms.Control
Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Layout
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Rendering
Imports Dalletro.Forms.Widgets.Design

Namespace Widgets

<Designer(GetType(TabPageDesigner))> _
Public Class PageSwitcher

    Inherits ContainerBase

#Region "Members"

    ''' <summary>
    ''' Nothing until InternalLayout or ActivatePage sets it; every forwarding method checks for
    ''' Nothing first.
    ''' </summary>
    Protected oActivePage As TabPage = Nothing
    ''' <summary>
    ''' Shared with OnPaint, which reads its InTransition, Pct, OldPage and NewPage to draw the
    ''' slide.
    ''' </summary>
    Protected oTransition As PageSwitcherTransition = New PageSwitcherTransition()
    ''' <summary>
    ''' When True outside design mode, ActivatePage starts a transition instead of calling Layout.
    ''' </summary>
    Protected bUseAnimations As Boolean = False

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised before the field changes, so a handler reading ActivePage still gets the old page;
    ''' oOldPage is Nothing on the first activation.
    ''' </summary>
    Event ActivePageChanged(ByVal oOldPage As TabPage, ByVal oNewPage As TabPage)

#End Region

#Region "Properties"

    Public ReadOnly Property ActivePage() As TabPage

        Get

            Return oActivePage

        End Get

    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Children are placed at (0, 0) at the switcher's size because OnPaint translates by the
    ''' switcher's own origin; inactive pages keep this geometry too, so switching pages needs no
    ''' resizing.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)

        Dim oChild As WidgetBase

        For Each oChild In oChildren

            oChild.Size = Me.Size
            oChild.Location = New Point(0, 0)

        Next


        ' Only the first child is picked, and only when nothing is active, so an explicit choice
        ' survives later layouts.
        If oChildren.Count > 0 And oActivePage Is Nothing Then

            oActivePage = oChildren(0)
            
        End If

        Me.Invalidate()

    End Sub

    Public Sub ActivatePage(ByVal oPage As TabPage)

        ' Activating the page that is already active does nothing and raises no event.
        If Not oActivePage Is oPage Then

            If Not Me.DesignMode And bUseAnimations Then

                oTransition.StartTransition(oActivePage, oPage)

                RaiseEvent ActivePageChanged(oActivePage, oPage)

                oActivePage = oPage

            Else

                RaiseEvent ActivePageChanged(oActivePage, oPage)

                oActivePage = oPage

                ' Layout runs only on the immediate path; the animated path leaves repainting to
                ' the transition.
                Me.Layout()

            End If

        End If

    End Sub

    Public Sub ActivatePage(iPageIndex As Integer)

        ' Indexes at or beyond the child count are ignored; e.g. with three children,
        ' ActivatePage(3) does nothing.
        If oChildren.Count > iPageIndex Then

            ActivatePage(oChildren.Item(iPageIndex))
        
        End If

    End Sub
    
    ''' <summary>
    ''' Returns the active page for any point, since it covers the whole switcher.
    ''' </summary>
    Protected Friend Overrides Function GetImmediateWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase

        If Not oActivePage Is Nothing Then
            
            Return oActivePage

        Else
            
            Return Nothing

        End If

    End Function

    Protected Friend Overrides Function GetWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase

        If Not oActivePage Is Nothing Then

            ' Converts from the switcher's parent coordinates into the page's, which sits at (0,
            ' 0) inside the switcher.
            iX -= oBounds.X
            iY -= oBounds.Y

            Return oActivePage.GetWidgetAtTranslated(iX, iY)

        Else

            Return Nothing

        End If

    End Function

    Protected Friend Overrides Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase

        ' Coordinates here are surface coordinates and pass to the page unchanged; with no active
        ' page, a point inside still hits the switcher itself.
        If Me.BoundsInSurface.Contains(iX, iY) Then

            If Not oActivePage Is Nothing Then

                Return oActivePage.GetWidgetAtInclude(iX, iY)

            Else

                Return Me

            End If

        Else

            Return Nothing

        End If

    End Function

    Protected Friend Overrides Sub OnPaint(ByVal e As PaintWidgetArgs)

        If bLayoutSuspended Then Return

        If (oTransition.InTransition) Then

            Dim iCurrentOffset As Integer

            ' The clip is narrowed to the switcher so sliding pages that extend past its edges are
            ' cut off, and it is restored with Replace at the end.
            Dim oSaveClipRect As RectangleF = e.Graphics.ClipBounds
            e.Graphics.SetClip(Me.Bounds, CombineMode.Intersect)

            Dim oSaveMatrix As Matrix = e.Graphics.Transform

            If bLayoutNeeded Then

                bLayoutNeeded = False
                Me.InternalLayout(e.Graphics)

            End If

            OnDrawBackground(e)

            ' Turns the percentage into pixels; e.g. Pct 40 on a 300 px wide switcher gives 120,
            ' so the old page is drawn 120 px left of the origin and the new page starts 180 px
            ' right of it. At Pct 100 the new page lands exactly on the origin.
            iCurrentOffset = (oTransition.Pct * oBounds.Width) / 100

            If Not oTransition.OldPage Is Nothing Then

                oSaveMatrix = e.Graphics.Transform
                e.Graphics.TranslateTransform(oBounds.X - iCurrentOffset, oBounds.Y)

                oTransition.OldPage.OnPaint(e)

                e.Graphics.Transform = oSaveMatrix

            End If

            If Not oTransition.NewPage Is Nothing Then

                oSaveMatrix = e.Graphics.Transform
                ' The new page is drawn one full width to the right of the old one, so the two
                ' stay edge to edge while sliding.
                e.Graphics.TranslateTransform(oBounds.X - iCurrentOffset + oBounds.Width, oBounds.Y)

                oTransition.NewPage.OnPaint(e)

                e.Graphics.Transform = oSaveMatrix

            End If

            OnDrawForeground(e)

            ' Draws any designer adornments
            Me.DrawDesignerAdornments(e.Graphics)

            e.Graphics.SetClip(oSaveClipRect, CombineMode.Replace)

        Else

            ' Same clip, lazy layout and background steps as the transition branch, but only the
            ' active page is drawn, at the switcher's origin.
            Dim oSaveClipRect As RectangleF = e.Graphics.ClipBounds
            e.Graphics.SetClip(Me.Bounds, CombineMode.Intersect)

            Dim oSaveMatrix As Matrix = e.Graphics.Transform

            If bLayoutNeeded Then

                bLayoutNeeded = False
                Me.InternalLayout(e.Graphics)

            End If

            OnDrawBackground(e)

            ' Only show the active page if it is supposed to be visible or
            ' if we are in design-time.
            ' ME means that bitwise OR will be used instead of
            ' logical OR. The difference is that both sides of the OR
            ' will be evaluated.
            If Not oActivePage Is Nothing AndAlso _
                (Me.DesignMode Or oActivePage.Visible) Then

                oSaveMatrix = e.Graphics.Transform
                e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)

                oActivePage.OnPaint(e)

                e.Graphics.Transform = oSaveMatrix

            End If

            OnDrawForeground(e)

            ' Draws any designer adornments
            Me.DrawDesignerAdornments(e.Graphics)

            e.Graphics.SetClip(oSaveClipRect, CombineMode.Replace)

        End If


    End Sub

    Protected Friend Overrides Sub OnMouseCaptureChanged(ByVal bCapture As Boolean)

        If Not oActivePage Is Nothing Then

            oActivePage.OnMouseCaptureChanged(bCapture)

        End If

    End Sub

    Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not oActivePage Is Nothing Then

            ' Only the active page receives mouse input; the event is rebuilt with coordinates
            ' shifted into page space, keeping button, clicks and delta.
            oActivePage.OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))

        End If

    End Sub

    Protected Friend Overrides Sub OnMouseLeave()

        If Not oActivePage Is Nothing Then

            oActivePage.OnMouseLeave()

        End If

    End Sub

    Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not oActivePage Is Nothing Then
            
            oActivePage.OnMouseWheel(New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
        
        End If

    End Sub

    Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not oActivePage Is Nothing Then
            
            oActivePage.OnMouseMove(New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
        
        End If

    End Sub

    Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not oActivePage Is Nothing Then
            
            oActivePage.OnMouseUp(New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))

        End If

    End Sub

#End Region

End Class


''' <summary>
''' Holds the state of one page slide: the two pages, a progress percentage and a flag.
''' StartTransition resets progress to 0 and OnTick adds 20, so five ticks take Pct from 0 to 100.
''' </summary>
Public Class PageSwitcherTransition

#Region "Properties"

    Public Property OldPage() As TabPage

        Get

            Return oOldPage

        End Get

        Set(ByVal Value As TabPage)

            oOldPage = Value

        End Set

    End Property

    Public Property NewPage() As TabPage

        Get

            Return oNewPage

        End Get

        Set(ByVal Value As TabPage)

            oNewPage = Value

        End Set

    End Property

    Public Property Pct() As Integer

        Get

            Return iPct

        End Get

        Set(ByVal Value As Integer)

            iPct = Value

        End Set

    End Property

    Public Property InTransition() As Boolean

        Get

            Return bInTransition

        End Get

        Set(ByVal Value As Boolean)

            bInTransition = Value

        End Set

    End Property

#End Region

#Region "Members"

    Private oOldPage As TabPage
    Private oNewPage As TabPage
    Private iPct As Integer
    Private bInTransition

#End Region

#Region "Methods"

    ''' <summary>
    ''' Starting again overwrites any slide in progress and restarts it at 0.
    ''' </summary>
    Public Sub StartTransition(ByVal _OldPage As TabPage, ByVal _NewPage As TabPage)

        oOldPage = _OldPage
        oNewPage = _NewPage
        bInTransition = True
        iPct = 0

    End Sub

    Public Sub OnTick()

        iPct += 20

    End Sub

#End Region



End Class

End Namespace
