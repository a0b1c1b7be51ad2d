' Tab header for one ribbon page that adapts to the owning Ribbon's display mode. The Ribbon is
' found through the container's parent and cached on first success. While the ribbon is minimized
' the tab never reports itself active, and a click opens the page in a popup instead of activating
' it. Double-clicking toggles between regular and minimized display; sizing uses text measurement
' and painting goes through the renderer.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets.Ribbon

    Public Class RibbonTabButton
        Inherits TabButton

        Private oRibbon As Ribbon

#Region "Constructors"

        Public Sub New(ByVal oPage As ITabPage)
            MyBase.New(oPage)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Caches the first non-Nothing owner; until the button is attached it returns Nothing and
        ''' retries on each call, and once cached the owner is never looked up again.
        ''' </summary>
        Private Function GetRibbon() As Ribbon
            If oRibbon Is Nothing Then
                oRibbon = GetOwner()
            End If

            Return oRibbon
        End Function

        Public Overrides ReadOnly Property IsActive() As Boolean
            Get
                ' A minimized ribbon shows no page, so no tab is drawn as selected.
                If Not GetRibbon() Is Nothing AndAlso oRibbon.GetDisplayMode() = RibbonDisplayMode.Minimized Then
                    Return False
                End If

                Return MyBase.IsActive
            End Get
        End Property

#End Region

#Region "Overrides"

        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
            Dim iWidth As Integer = TextRenderer.MeasureText(Text, Font).Width
            ' Text width plus 24 pixels of padding, with a fixed height of 20; e.g. text 50 wide
            ' gives 74 by 20.
            Return New Size(iWidth + 24, 20)
        End Function

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonTabButtonForeground(e.Graphics, Me)
        End Sub

        Private Function GetOwner() As Ribbon
            If Not oContainer Is Nothing AndAlso Not oContainer.ParentContainer Is Nothing Then
                ' CType throws if the container's parent is not a Ribbon.
                Return CType(oContainer.ParentContainer, Ribbon)
            End If

            Return Nothing
        End Function

        Protected Overrides Sub ActivatePage(ByVal e As MouseEventArgs)
            ' Without an owner the click is ignored; when minimized the page opens in a popup
            ' rather than being activated.
            If GetRibbon() Is Nothing Then
                Return
            End If
            If oRibbon.GetDisplayMode() = RibbonDisplayMode.Minimized Then
                GetRibbon().ShowRibbonPopup(oTabPage)
            Else
                MyBase.ActivatePage(e)
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)

            If Not GetRibbon() Is Nothing Then
                ' Regular goes to Minimized, and Minimized or Popup goes back to Regular; any
                ' other mode is left as is.
                If GetRibbon().GetDisplayMode() = RibbonDisplayMode.Regular Then
                    GetRibbon().SetDisplayMode(RibbonDisplayMode.Minimized)
                ElseIf GetRibbon().GetDisplayMode() = RibbonDisplayMode.Minimized OrElse GetRibbon().GetDisplayMode() = RibbonDisplayMode.Popup Then
                    GetRibbon().SetDisplayMode(RibbonDisplayMode.Regular)
                End If
            End If
        End Sub

        Public Overrides Sub QuickActivate()
            If Not oTabPage Is Nothing Then
                ' Activates the page directly, without the minimized-mode popup check that
                ' ActivatePage makes.
                oTabPage.Activate()
                Invalidate()
            End If
        End Sub

        Friend Overrides Function GetQuickAccessKeyBounds() As Rectangle
            Dim iWidth As Integer = TextRenderer.MeasureText(QuickAccessKey, Font).Width + 2
            Dim oArea As Rectangle = BoundsInSurface

            ' Centred horizontally, starting 5 pixels below the vertical centre and 16 tall; e.g.
            ' an area at x 100, width 80, height 20 and key text 10 wide give iWidth 12, left 134
            ' and top 15.
            Return New Rectangle(CInt(oArea.Left + oArea.Width / 2 - iWidth / 2), CInt(oArea.Top + oArea.Height / 2 + 5), iWidth, 16)
        End Function

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawRibbonTabButtonBackground(e.Graphics, Me)
        End Sub

#End Region

    End Class

End Namespace
