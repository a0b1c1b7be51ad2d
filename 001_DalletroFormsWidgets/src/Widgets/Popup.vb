' Shows a stack of child widgets in a separate PopupHostSurface window and lets the keyboard move
' through them. ShowPopup creates the host on first use, places it at the given point, sizes it
' from an imposed size or the preferred size, keeps it on screen and fades it in, raising Opening
' and Opened. Closing comes back through the host's Closing event, which raises Closing and Closed
' around clearing the shown flag; HidePopup only asks the host to close. Up and Down move the
' current item in tab order and fake hover on it, while Enter and Right fake a left-button release
' to activate it.
Imports System.Windows.Forms.Control
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports Dalletro.Forms.Widgets.Toolkit.Interop
Imports Dalletro.Forms.Widgets.Layout
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Rendering
Imports Dalletro.Forms.Widgets.Design

Namespace Widgets

<Designer(GetType(PopupDesigner))> _
Public Class Popup

    Inherits StackLayoutContainer


#Region "Members"

    ' A reference to the surface hosting the Popup
    Protected oPopupHost As PopupHostSurface

    ' TRUE if the surface is visible
    Protected bShown As Boolean

    ' The related widget, if any
    Protected oRelatedWidget As WidgetBase

    ' The widget to be automatically resized
    Protected oResizableWidget As IResizableWidget

    ' The size imposed by the caller (if any)
    Protected oImposedSize As Size

    ' The projection of the popup content relative to the popup point.
    Protected oProjection As PopupProjection

#End Region

#Region "Properties"

    ''' <summary>
    ''' Closing and Closed come from the host closing; Opening and Opened come from ShowPopup, in
    ''' that order.
    ''' </summary>
    Public Event Closing(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Closed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Opening(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Opened(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Methods"

    ''' <summary>
    ''' With no current item, the first widget in tab order is taken; otherwise the next one. The
    ''' old item gets OnMouseLeave only when the selection really moves, and the new one gets a
    ''' buttonless move at (0, 0) so it draws as hovered.
    ''' </summary>
    Protected Sub SelectNextItem()

        If oCurrentItem Is Nothing Then

            If oChildren.Count > 0 Then

                oCurrentItem = GetFirstChildWidgetInTabOrder(False)

            End If

        Else

            Dim oNext As WidgetBase = GetNextWidget(oCurrentItem, False)

            If Not oNext Is oCurrentItem Then

                oCurrentItem.OnMouseLeave()
            
            End If

            oCurrentItem = oNext

        End If

        If Not oCurrentItem Is Nothing Then

            oCurrentItem.OnMouseMove(New MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 0))

        End If


    End Sub

    ''' <summary>
    ''' Mirrors SelectNextItem, passing True to walk tab order backwards.
    ''' </summary>
    Protected Sub SelectPreviousItem()


        If oCurrentItem Is Nothing Then

            If oChildren.Count > 0 Then

                oCurrentItem = GetFirstChildWidgetInTabOrder(True)

            End If

        Else

            Dim oNext As WidgetBase = GetNextWidget(oCurrentItem, True)

            If Not oNext Is oCurrentItem Then

                oCurrentItem.OnMouseLeave()

            End If

            oCurrentItem = oNext

        End If

        If Not oCurrentItem Is Nothing Then

            oCurrentItem.OnMouseMove(New MouseEventArgs(Windows.Forms.MouseButtons.None, 0, 0, 0, 0))

        End If


    End Sub
    
    
    Protected Friend Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' The base handling runs first, before the popup's own arrow and Enter handling.
        MyBase.OnKeyDown(e)

        Select Case e.KeyCode

            Case Keys.Down

                SelectNextItem()

            Case Keys.Up

                SelectPreviousItem()

            Case Keys.Enter

                If Not oCurrentItem Is Nothing Then

                    ' Enter activates the current item by sending it a left button release on it.
                    oCurrentItem.OnMouseUp(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, oCurrentItem.Bounds.Left, oCurrentItem.Bounds.Top, 0))

                End If

            Case Keys.Right

                If Not oCurrentItem Is Nothing Then

                    ' Right opens a submenu only for a MenuItem that has one; other items ignore
                    ' the key.
                    If TypeOf oCurrentItem Is MenuItem Then

                        If DirectCast(oCurrentItem, MenuItem).HasPopup() Then

                            oCurrentItem.OnMouseUp(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, oCurrentItem.Bounds.Left, oCurrentItem.Bounds.Top, 0))

                        End If

                    End If

                End If

            Case Keys.Left

                ' Left closes the topmost popup only when this popup was opened from a MenuItem;
                ' otherwise the key is ignored.
                If Not oRelatedWidget Is Nothing AndAlso _
                    TypeOf oRelatedWidget Is MenuItem Then
                    
                    ToolkitManager.GetInstance().PopupManager.HideTopPopup()

                End If

        End Select

    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property IsShown() As Boolean

        Get

            Return bShown

        End Get

    End Property

    ''' <summary>
    ''' When set, its Resizability decides the host's resize type at show time, and GetPreferedSize
    ''' adds 10 px for the resize handle.
    ''' </summary>
    Public Property ResizableWidget() As IResizableWidget

        Get

            Return oResizableWidget

        End Get

        Set(ByVal Value As IResizableWidget)

            If Not Value Is oResizableWidget Then

                oResizableWidget = Value

            End If

        End Set


    End Property

    Friend Function GetRelatedWidget() As WidgetBase

        Return oRelatedWidget

    End Function

    Friend Sub SetRelatedWidget(ByVal oWidget As WidgetBase)

        oRelatedWidget = oWidget

    End Sub
    
    Friend Overridable Function GetPopupHost() As PopupHostSurface

        Return oPopupHost

    End Function

    Friend Overridable Sub SetPopupHost(ByVal _PopupHost As PopupHostSurface)
        
        oPopupHost = _PopupHost

    End Sub

    ''' <summary>
    ''' Resizes the host to the new preferred size whenever the children change, unless layout is
    ''' suspended or no host exists yet.
    ''' </summary>
    Protected Overrides Sub ChildrenCollectionChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)

        If Not Me.bLayoutSuspended Then

            If Not oPopupHost Is Nothing Then

                ' Resize the host if the popup is visible
                oPopupHost.Size = GetPreferedSize(oPopupHost.Graphics)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Attached once to each host this popup creates; IsShown is already False by the time Closed
    ''' handlers run.
    ''' </summary>
    Private Sub PopupHost_Closing(ByVal sender As Object, ByVal e As System.EventArgs)

        RaiseEvent Closing(Me, EventArgs.Empty)

        bShown = False

        RaiseEvent Closed(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Uses the working area of the screen holding the top-left corner. Bounds that fit are
    ''' returned unchanged; otherwise the size is capped at the area minus 2 px and the rectangle is
    ''' pushed back inside. E.g. in a 1920×1080 working area at (0, 0), (1800, 900, 200×300) gets X
    ''' = 1920 − 200 = 1720 and Y = 1080 − 1 − 300 = 779.
    ''' </summary>
    Private Function FitBoundsInScreen(ByVal rBounds As Rectangle) As Rectangle

        Dim rScreenBounds As Rectangle = Screen.GetWorkingArea(rBounds.Location)

        If Not rScreenBounds.Contains(rBounds) Then

            ' Only attempt to resize if the bounds are too big
            Dim sBounds As Size = New Size(Math.Min(rScreenBounds.Width - 2, rBounds.Width), _
                                           Math.Min(rScreenBounds.Height - 2, rBounds.Height))

            rBounds.Size = sBounds

            If rBounds.Right > rScreenBounds.Right Then

                rBounds.X = rScreenBounds.Right - rBounds.Width

            ElseIf rBounds.Left < rScreenBounds.Left Then

                rBounds.X = rScreenBounds.Left

            End If

            If rBounds.Bottom > rScreenBounds.Bottom Then

                rBounds.Y = rScreenBounds.Bottom - 1 - rBounds.Height

                Return rBounds

            ElseIf rBounds.Top < rScreenBounds.Top Then

                rBounds.Y = rScreenBounds.Top

            End If


        End If

        Return rBounds

    End Function

    Public Overloads Sub ShowPopup(ByVal oPt As Point, ByVal oParent As IntPtr, ByVal bShowHostBorder As Boolean, ByVal _ImposedSize As System.Drawing.Size, ByVal _Projection As PopupProjection)

        ' The imposed size stays stored, so later calls through the shorter overload also use it.
        oImposedSize = _ImposedSize

        ShowPopup(oPt, oParent, bShowHostBorder, _Projection)

    End Sub

    Public Overloads Sub ShowPopup(ByVal oPt As Point, ByVal oParent As IntPtr, ByVal bShowHostBorder As Boolean, ByVal _Projection As PopupProjection)

        ' A host is reused until it is disposed; background, border and the Closing handler are
        ' set only when a new one is made, so bShowHostBorder has no effect on a reused host.
        If oPopupHost Is Nothing OrElse oPopupHost.IsDisposed Then

            oPopupHost = New PopupHostSurface(Me)

            oPopupHost.BackColor = Color.White

            oPopupHost.ShowBorder = bShowHostBorder

            AddHandler oPopupHost.Closing, AddressOf Me.PopupHost_Closing

        End If

        ' Move the popupHost window to correct location
        oPopupHost.Location = oPt

        ' Opening fires after the host is placed but before it is sized or shown.
        RaiseEvent Opening(Me, EventArgs.Empty)

        If Not oResizableWidget Is Nothing Then

            oPopupHost.ResizeType = oResizableWidget.Resizability()

        Else

            oPopupHost.ResizeType = PopupResizeType.None

        End If

        ' Resize the host (view port size) to less than the real size, otherwise the
        ' animation will display the full content.
        ' The real size is set after the SizeChanged call, so the whole content
        ' is revealed by resizing the window (may or may not be animated).
        oPopupHost.Size = New Size(10, 10)


        ' If an imposed size is to be used, pass it through
        If oImposedSize = Size.Empty Then

            ' Otherwise, let the content decide
            oPopupHost.Size = Me.GetPreferedSize(oPopupHost.Graphics)

            ' Top moves the host up by its own height so it opens above the point, and Left moves
            ' it left by its width; other projections keep the point as the top-left corner.
            ' Projection applies only when no size is imposed.
            Select Case _Projection

                Case PopupProjection.Top

                    oPopupHost.Top -= oPopupHost.Height

                Case PopupProjection.Left

                    oPopupHost.Left -= oPopupHost.Width

            End Select

            oPopupHost.Bounds = FitBoundsInScreen(oPopupHost.Bounds)

            oPopupHost.ShowAnimated(PopupAnimationEffect.FadeIn, False, IntPtr.Zero)

        Else

            oPopupHost.Size = oImposedSize

            oPopupHost.Bounds = FitBoundsInScreen(oPopupHost.Bounds)

            oPopupHost.ShowAnimated(PopupAnimationEffect.FadeIn, False, IntPtr.Zero)

        End If


        RaiseEvent Opened(Me, EventArgs.Empty)

        ' Set after Opened is raised, so IsShown is still False inside Opened handlers.
        bShown = True


    End Sub

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)


        e.Renderer.DrawPopupBackground(e.Graphics, Me)


    End Sub

    ''' <summary>
    ''' Does nothing unless shown. The host's Closing raises Closing and Closed once, as when the
    ''' host closes itself.
    ''' </summary>
    Public Sub HidePopup()

        If Not bShown Then Exit Sub

        ' Hide the popup host
        oPopupHost.HidePopup()

    End Sub

    ''' <summary>
    ''' Adds 20 px of height to the base size in design mode or 4 px at run time, uses a width of
    ''' 100 px when the content has none, and adds 10 px more when resizable; e.g. a base of 0×60
    ''' with a resizable widget at run time gives 100×74.
    ''' </summary>
    Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size

        ' Get the basic size
        GetPreferedSize = MyBase.GetPreferedSize(g)

        If DesignMode Then

            GetPreferedSize.Height += 20

        Else

            GetPreferedSize.Height += 4

        End If

        If GetPreferedSize.Width = 0 Then

            GetPreferedSize.Width = 100

        End If

        ' If the popup is resizable, then add the height of the resize handle
        If Not oResizableWidget Is Nothing Then

            GetPreferedSize.Height += 10

        End If


    End Function

    Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
        Get
            Return New Padding(0)
        End Get
    End Property

#End Region


End Class

End Namespace
