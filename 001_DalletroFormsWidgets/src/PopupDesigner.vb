' Handles design-time behaviour for popup widgets. Selecting the popup, its related widget or one
' of its descendants creates a PopupHostSurface through the designer host and shows the popup at a
' location derived from the related widget. Selecting something unrelated hides the popup and
' destroys that surface. While HidePopup runs, the WidgetMenuCommandHandler reports pending
' changes, which keeps the no-selection branch of OnSelectionChanged from hiding again. Subclasses
' adjust placement through GetPopupLocation and can hook OnPopupShowing and OnPopupHiding. A
' 20-pixel strip at the bottom of the popup acts as an add-widget button.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior

Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend Class PopupDesigner
    Inherits StackLayoutDesigner

    ''' <summary>
    ''' Holds the designed component as a Popup and is set in Initialize. Later methods dereference
    ''' it without null checks, so Initialize must run first.
    ''' </summary>
    Protected _hostPopup As Popup
    ''' <summary>
    ''' Holds the host surface this designer created. It is non-null only between its creation in
    ''' OnSelectionChanged and HidePopup, and HidePopup destroys only a surface recorded here.
    ''' </summary>
    Protected _popupSurface As PopupHostSurface

    Public Overrides Sub Initialize(ByVal widgetComponent As IComponent)
        MyBase.Initialize(widgetComponent)

        _hostPopup = DirectCast(widgetComponent, Popup)

    End Sub

    Protected Overrides Sub OnComponentRemoving(ByVal sender As Object, ByVal e As ComponentEventArgs)
        MyBase.OnComponentRemoving(sender, e)
        ' Only removal of this designer's own component closes the popup, and only while it is
        ' shown.
        If e.Component Is Me.Component AndAlso _hostPopup.IsShown Then
            Me.HidePopup()
        End If
    End Sub

    ''' <summary>
    ''' Returns the related widget's location inside its host surface, translated into the client
    ''' coordinates of the form's parent control. The form comes from the related widget's host
    ''' surface, falling back to the designer host's root component. Returns Point.Empty when there
    ''' is no related widget, no form, or the form has no parent.
    ''' </summary>
    Protected Function GetPopupAnchor() As Object
        If Me.oWidget IsNot Nothing AndAlso
           (DirectCast(Me.oWidget, Popup).GetRelatedWidget() IsNot Nothing) Then

            Dim formEx As Control =
                DirectCast(Me.oWidget, Popup).GetRelatedWidget().HostSurface.FindForm()

            If formEx Is Nothing Then
                If Me.oDesignerHost IsNot Nothing Then
                    formEx = CType(Me.oDesignerHost.RootComponent, Control)
                End If
            End If

            If formEx IsNot Nothing Then
                Dim anchor As Point = DirectCast(Me.oWidget, Popup).GetRelatedWidget().BoundsInSurface.Location
                'adjust for host surface
                Dim parent As Control = formEx.Parent
                If parent IsNot Nothing Then
                    Dim pointOrg As New Dalletro.Forms.Common.Win32.POINT(0, 0)
                    ' MapWindowPoints converts one point, the surface's origin, into the parent
                    ' window's client coordinates.
                    Dalletro.Forms.Common.Win32.MapWindowPoints(DirectCast(Me.oWidget, Popup).GetRelatedWidget().HostSurface.Handle,
                        parent.Handle, pointOrg, 1)

                    Dim newPoint As New Point(pointOrg.x, pointOrg.y)
                    ' If the surface origin maps to (30, 40) and the widget sits at (10, 5) in the
                    ' surface, the anchor is (40, 45).
                    newPoint.Offset(anchor.X, anchor.Y)
                    Return newPoint
                End If
            End If
        End If

        Return Point.Empty
    End Function

    ''' <summary>
    ''' Chooses a position from the related widget's type, but only when the root component is a
    ''' Form. For a gallery, the point below it is converted to screen coordinates through the
    ''' popup's host surface. For a menu item, the popup goes to its right; for any other widget, it
    ''' goes below in anchor coordinates. Without a related widget, the result is (5, 5) on the root
    ''' form in screen coordinates. All other cases return (0, 0).
    ''' </summary>
    Protected Overridable Function GetPopupLocation() As Point

        Dim widgetAsPoup As Popup = TryCast(Me.oWidget, Popup)
        If widgetAsPoup IsNot Nothing AndAlso (widgetAsPoup.GetRelatedWidget() IsNot Nothing) Then

            If Me.oDesignerHost IsNot Nothing Then
                Dim rootForm As Form = TryCast(Me.oDesignerHost.RootComponent, Form)
                If rootForm IsNot Nothing Then

                    If TypeOf widgetAsPoup.GetRelatedWidget() Is RibbonGroupGallery Then
                        Dim anchor As Point = GetPopupAnchor()
                        Return Me.oWidget.HostSurface.PointToScreen(New Point(anchor.X,
                                             anchor.Y + widgetAsPoup.GetRelatedWidget().Bounds.Height))
                    Else
                        Dim anchor As Point = GetPopupAnchor()

                        If TypeOf widgetAsPoup.GetRelatedWidget() Is MenuItem Then
                            ' A related menu item 120 pixels wide with anchor (40, 45) gives (160,
                            ' 45).
                            Return New Point(
                                widgetAsPoup.GetRelatedWidget().Bounds.Width + anchor.X,
                                                anchor.Y)
                        Else

                            ' A related widget 22 pixels high with anchor (40, 45) gives (40, 67).
                            Return New Point(anchor.X,
                                             anchor.Y + widgetAsPoup.GetRelatedWidget().Bounds.Height)
                        End If
                    End If
                End If
            End If
        Else

            If Me.oDesignerHost IsNot Nothing Then
                Dim rootForm As Form = TryCast(Me.oDesignerHost.RootComponent, Form)
                If rootForm IsNot Nothing Then
                    Dim defaultPoint As New Point(5, 5)
                    Return rootForm.PointToScreen(defaultPoint)
                End If
            End If
        End If

        Return New Point(0, 0)
    End Function

    ''' <summary>
    ''' Supplies the owner window for ShowPopup, which casts the result to Control and reads its
    ''' Handle.
    ''' </summary>
    Private Function GetPopupParent() As ComponentModel.Component
        If Me.oDesignerHost IsNot Nothing Then
            Return CType(Me.oDesignerHost.RootComponent, ComponentModel.Component)
        Else
            Return Nothing
        End If
    End Function

    Public Overrides Function GetGlyphs(
        ByVal service As BehaviorService,
        ByVal selected As Boolean) _
        As List(Of Glyph)

        ' This designer contributes no selection glyphs for the popup.
        Return New List(Of Glyph)
    End Function

    ''' <summary>
    ''' Tells the command handler a copy is in progress, runs the OnPopupShowing hook, then shows
    ''' the popup at GetPopupLocation with Bottom projection, owned by the root component's window.
    ''' </summary>
    Private Sub ShowPopup()
        If Me.oDesignerHost IsNot Nothing Then
            Dim handler As WidgetMenuCommandHandler =
                 CType(GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
            If handler IsNot Nothing Then
                handler.SetIsCopying(True)
            End If
        End If

        OnPopupShowing()

        _hostPopup.ShowPopup(Me.GetPopupLocation,
                         CType(Me.GetPopupParent(), Control).Handle, True, PopupProjection.Bottom)
    End Sub

    Public Sub ClosePopup()
        HidePopup()
    End Sub

    Protected Overridable Sub OnPopupHiding()

    End Sub

    Protected Overridable Sub OnPopupShowing()

    End Sub

    ''' <summary>
    ''' Teardown runs in this order: set copying off and pending changes on, run the hook, hide the
    ''' popup, detach and destroy the host surface, then clear pending changes.
    ''' </summary>
    Private Sub HidePopup()
        If Me.oDesignerHost IsNot Nothing Then
            Dim handler As WidgetMenuCommandHandler =
                 CType(GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
            If handler IsNot Nothing Then
                handler.SetIsCopying(False)
                handler.SetHasPendingChanges(True)
            End If
        End If

        OnPopupHiding()
        _hostPopup.HidePopup()
        If _popupSurface IsNot Nothing Then

            ' A local copy is kept because the field is cleared before DestroyComponent is called.
            Dim cache As PopupHostSurface = _popupSurface

            ' The surface is unlinked from the popup, the widget and this designer before it is
            ' destroyed, so none of them still refers to it afterwards.
            _popupSurface.SetMainContainer(Nothing)
            _popupSurface = Nothing
            Me.oWidget.HostSurface = Nothing
            DirectCast(Me.oWidget, Popup).SetPopupHost(Nothing)

            Me.oDesignerHost.DestroyComponent(cache)
        End If

        If Me.oDesignerHost IsNot Nothing Then
            Dim handler As WidgetMenuCommandHandler =
                 CType(GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
            If handler IsNot Nothing Then
                handler.SetHasPendingChanges(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works in three stages on each selection change. First, it tracks whether this popup became
    ''' selected and, if so, ensures a host surface exists and shows the popup. Second, if the popup
    ''' is shown but no longer selected, it hides it unless the new primary selection keeps it open.
    ''' Third, if the popup is still hidden, it shows it when the primary selection belongs to it.
    ''' </summary>
    Protected Overrides Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' bSelected flips only when the selection service's answer differs, so a repeated event
        ' with the same selection does not show the popup again.
        If Me.oSelectionService.GetComponentSelected(Me.oWidget) <> Me.bSelected Then
            Me.bSelected = Not Me.bSelected
            If Me.bSelected Then
                If Not _hostPopup.IsShown Then

                    ' A surface is created only if the popup has none; if creation fails, the
                    ' error is shown and ShowPopup still runs.
                    If _hostPopup.GetPopupHost() Is Nothing Then
                        If Me.oDesignerHost IsNot Nothing Then
                            Try
                                _hostPopup.SetPopupHost(CType(
                                    Me.oDesignerHost.CreateComponent(
                                    GetType(PopupHostSurface)), PopupHostSurface))
                                _popupSurface = _hostPopup.GetPopupHost()
                                _hostPopup.GetPopupHost().SetMainContainer(_hostPopup)
                            Catch ex As Exception
                                MessageBox.Show(ex.ToString())
                            End Try
                        End If
                    End If

                    Me.ShowPopup()
                End If
            End If
        End If

        If _hostPopup.IsShown AndAlso Not Me.bSelected Then
            Dim primary As WidgetBase =
                TryCast(Me.oSelectionService.PrimarySelection, WidgetBase)
            ' When no widget is primary, the popup closes only if the command handler exists and
            ' reports no pending changes; this is also what blocks re-entry during HidePopup.
            If primary Is Nothing Then
                If Me.oDesignerHost IsNot Nothing Then
                    Dim handler As WidgetMenuCommandHandler =
                     CType(Me.GetService(GetType(WidgetMenuCommandHandler)), WidgetMenuCommandHandler)
                    If handler IsNot Nothing AndAlso Not handler.GetHasPendingChanges() Then
                        Me.HidePopup()
                    End If
                End If
            Else
                ' The popup stays open while the primary selection is one of its descendants or
                ' ComparePopupOrder returns True for it.
                If Not Me.IsAncestor(_hostPopup, primary) AndAlso
                    Not ToolkitManager.GetInstance().PopupManager.ComparePopupOrder(DirectCast(Me.oWidget, Popup), primary) Then
                    Me.HidePopup()
                End If
            End If
        End If

        ' Selecting a descendant of the popup, or its related widget, reopens a hidden popup,
        ' including one hidden by the stage above.
        If Not _hostPopup.IsShown Then
            Dim primary As WidgetBase = TryCast(Me.oSelectionService.PrimarySelection, WidgetBase)
            If primary IsNot Nothing Then
                If Me.IsAncestor(_hostPopup, primary) OrElse
                    ((DirectCast(Me.oWidget, Popup).GetRelatedWidget() IsNot Nothing) AndAlso
                     DirectCast(Me.oWidget, Popup).GetRelatedWidget() Is primary) Then

                    If _hostPopup.GetPopupHost() Is Nothing Then
                        If Me.oDesignerHost IsNot Nothing Then
                            Try
                                _hostPopup.SetPopupHost(CType(
                                    Me.oDesignerHost.CreateComponent(
                                    GetType(PopupHostSurface)), PopupHostSurface))
                                _popupSurface = _hostPopup.GetPopupHost()
                                _hostPopup.GetPopupHost().SetMainContainer(_hostPopup)
                            Catch ex As Exception
                                MessageBox.Show(ex.ToString())
                            End Try
                        End If
                    End If
                    Me.ShowPopup()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the widget types offered as children of a popup; ApplicationMenuDesigner narrows this
    ''' to application menu items.
    ''' </summary>
    Public Overrides ReadOnly Property ProposedChildTypes() As Type()
        Get
            Return New Type() {
                GetType(RibbonActionMenuItem),
                GetType(MenuItem),
                GetType(Gallery),
                GetType(MenuSeparator),
                GetType(MenuHeading),
                GetType(ColorPicker)}
        End Get
    End Property

    ''' <summary>
    ''' Returns a 20-pixel strip along the bottom of the area inside the padding, shared by
    ''' painting, clicking and cursor logic: padded bounds (10, 10, 200, 300) give (10, 290, 200,
    ''' 20).
    ''' </summary>
    Private Function GetAddWidgetButtonRectangle() As Rectangle
        Return New Rectangle(
            Me.oWidget.BoundsWithoutPadding.Left,
            Me.oWidget.BoundsWithoutPadding.Bottom - 20,
            Me.oWidget.BoundsWithoutPadding.Width,
            20)
    End Function

    Public Overrides Sub PaintAdornments(ByVal g As System.Drawing.Graphics)
        MyBase.PaintAdornments(g)

        Me.PaintPopupButton(g)
    End Sub

    ''' <summary>
    ''' The resource stream is opened and the bitmap decoded on every paint, and both are disposed
    ''' by the Using blocks.
    ''' </summary>
    Protected Overridable Sub PaintPopupButton(ByVal g As System.Drawing.Graphics)
        Using resourceStream As System.IO.Stream =
            GetType(EmptyMarker).Assembly.GetManifestResourceStream(StringDecryptor.GetString(262913324))
            Using buttonWidget As Bitmap = CType(Bitmap.FromStream(resourceStream), Bitmap)

                ' Centres the image with a 5-pixel offset, 5 pixels below the strip's top: strip
                ' (10, 290, 200, 20) gives x = 10 + 100 - 5 = 105 and y = 295.
                Dim locationX As Integer =
                    CInt(Me.GetAddWidgetButtonRectangle.Left + Me.GetAddWidgetButtonRectangle.Width / 2 - 5)
                g.DrawImageUnscaled(buttonWidget,
                                    locationX, Me.GetAddWidgetButtonRectangle.Top + 5)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The base handling runs first; a click inside the strip then opens the add-widget menu.
    ''' </summary>
    Protected Friend Overrides Sub OnMouseDown(ByVal pt As System.Drawing.Point)
        MyBase.OnMouseDown(pt)

        If Me.GetAddWidgetButtonRectangle().Contains(pt) Then
            Me.ShowAddWidgetMenu()
        End If
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over the strip; elsewhere the base cursor logic applies.
    ''' </summary>
    Protected Friend Overrides Sub OnSetCursor(pt As Point)
        If Me.GetAddWidgetButtonRectangle().Contains(pt) Then
            System.Windows.Forms.Cursor.Current = Cursors.Hand
        Else
            MyBase.OnSetCursor(pt)
        End If
    End Sub

    ''' <summary>
    ''' The empty override replaces the base drag handling, so drags started on a popup do nothing.
    ''' </summary>
    Protected Overrides Sub InitiateDrag(ByVal pt As System.Drawing.Point)
    End Sub
End Class
