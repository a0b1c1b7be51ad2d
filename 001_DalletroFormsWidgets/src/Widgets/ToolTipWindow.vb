' Shows a SuperToolTipItem in a borderless, semi-transparent, topmost window with a drop shadow
' that does not take focus or activation. ShowTip asks the toolkit renderer for the size, moves
' the window to the given point and shows it; the resize rebuilds the region from the renderer and
' repaints, and painting is also done by the renderer. ToolTip must be set before ShowTip, since
' sizing, region and painting all read it. bLayoutNeededPrivate records whether the window is
' showing, so a second ShowTip hides it first.
Imports System.Drawing
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets
    Public Class ToolTipWindow
        Inherits Form

        Public Sub New()
            bLayoutNeededPrivate = False
            MyBase.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            MyBase.ShowInTaskbar = False
            MyBase.ControlBox = False
            MyBase.StartPosition = FormStartPosition.Manual

            ' Not selectable, so it cannot take focus. Double buffering with all painting in
            ' WM_PAINT avoids flicker.
            MyBase.SetStyle(ControlStyles.Selectable, False)
            MyBase.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                             ControlStyles.DoubleBuffer, True)

            MyBase.Opacity = 0.85

        End Sub

        ''' <summary>
        ''' Gets or set the Widgets.SuperToolTipItem object that the window displays.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property ToolTip() As SuperToolTipItem
            Get
                Return Me.oTip
            End Get
            Set(ByVal value As SuperToolTipItem)
                Me.oTip = value
            End Set
        End Property

        Private oTip As SuperToolTipItem
        Private oHostSurfacePrivate As HostSurfaceBase
        Private bLayoutNeededPrivate As Boolean

        Protected Function GetSize(ByVal oTip As SuperToolTipItem) As Size

            Dim iHeight As Integer = 0
            Dim iWidth As Integer = 0

            'add footer
            If oTip.ShowFooter Then
                iHeight += 20
            End If

        End Function

        Public Sub ShowTip(ByVal oPt As Point)

            If Me.bLayoutNeededPrivate = True Then
                'hide first
                Me.HideTip()
            End If

            'get desired size
            Using oGraphics As Graphics = Me.CreateGraphics
                ' Setting Size raises OnResize when the size changes, so the region is rebuilt
                ' before the window is shown.
                Me.Size = ToolkitManager.GetInstance.Renderer.GetToolTipDesiredSize(oGraphics, Me.oTip)
            End Using
            Me.Location = oPt

            Me.bLayoutNeededPrivate = True

            MyBase.Show()
        End Sub

        Public Sub HideTip()
            Me.bLayoutNeededPrivate = False
            MyBase.Hide()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)

            Select Case m.Msg
                Case &H21, &H6 'WM_MOUSEACTIVATE, WM_ACTIVATE
                    ' 3 is MA_NOACTIVATE, so a click does not activate the window; both messages
                    ' skip the base handling.
                    m.Result = CType(3, IntPtr)
                    Exit Sub
            End Select
            MyBase.WndProc(m)

        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ToolkitManager.GetInstance.Renderer.DrawToolTip(e.Graphics, Me.oTip, Me.ClientRectangle)
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)

            Me.SetFormRegion()

            Me.Refresh()
        End Sub

        Protected Sub SetFormRegion()
            'Set the new region

            Dim oRegionOld As Region = MyBase.Region

            ' The old region is kept and disposed only after the new one is assigned, so the form
            ' never holds a disposed region.
            MyBase.Region = ToolkitManager.GetInstance.Renderer.GetToolTipRegion(MyBase.ClientRectangle)

            'dispose old region
            If Not oRegionOld Is Nothing Then
                oRegionOld.Dispose()
            End If

        End Sub

        Protected Overrides ReadOnly Property CreateParams() As CreateParams
            Get

                Dim cp As CreateParams = MyBase.CreateParams
                Const CS_DROPSHADOW As Int32 = &H20000
                Const WS_EX_TOPMOST As Int32 = &H8

                ' The drop shadow is a class style and topmost is an extended style, so each is
                ' OR'd into its own field.
                cp.ClassStyle = cp.ClassStyle Or CS_DROPSHADOW
                cp.ExStyle = cp.ExStyle Or WS_EX_TOPMOST

                Return cp

            End Get
        End Property

    End Class
End Namespace
