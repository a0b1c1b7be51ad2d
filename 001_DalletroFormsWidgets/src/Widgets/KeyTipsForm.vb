' Shows the manager's key tips in a borderless top-level window laid over the ribbon. The window's
' region is cut to the tip shapes, so only the tips are visible. Hit testing reports the window as
' transparent, so mouse input reaches the windows beneath it. The manager calls UpdateContents
' after changing its list, which recuts the region and repaints.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Dalletro.Forms.Common.DrawingHelpers
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets
  Public Class KeyTipsForm
    Inherits System.Windows.Forms.Control

    Private mManager As KeyTipManager
    Public Sub New(ByVal _Manager As KeyTipManager)
      mManager = _Manager
      SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
      SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Sub UpdateContents()
      UpdateRegion()
      Invalidate()
    End Sub

    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
      Get
        ' on ajoute WS_EX_NOACTIVATE, WS_EX_TOOLWINDOW & WS_EX_TOPMOST
        Dim params As System.Windows.Forms.CreateParams = MyBase.CreateParams

        ' In the designer the control stays a child window. At run time it has no parent and is a
        ' non-activating, topmost tool window, so showing it does not take focus from the host
        ' form.
        If DesignMode Then
          params.Style = params.Style Or &H40000000 ' WS_CHILD
        Else
          params.Parent = IntPtr.Zero
          params.ExStyle = params.ExStyle Or Win32.WS_EX_NOACTIVATE Or Win32.WS_EX_TOOLWINDOW Or Win32.WS_EX_TOPMOST
        End If

        Return params
      End Get
    End Property

    Private Function BuildRegionPath() As Drawing2D.GraphicsPath
      Dim path As New GraphicsPath
      Dim r As Rectangle

      If mManager IsNot Nothing Then
        For Each tip As KeyTip In mManager
          r = tip.Bounds
          ' Growing each rectangle by one pixel keeps its right and bottom edges inside the
          ' region.
          r.Width += 1
          r.Height += 1
          path.AddPolygon(GetOnePixRoundedPolygon(r))
        Next
      End If

      Return path
    End Function

    Private Sub UpdateRegion()
      ' The old region is disposed only after the new one has been assigned, so the control never
      ' holds a disposed region.
      Dim oldRegion As System.Drawing.Region = Me.Region
      Using path As GraphicsPath = BuildRegionPath()
        Me.Region = New System.Drawing.Region(path)
      End Using
      If oldRegion IsNot Nothing Then
        oldRegion.Dispose()
      End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
      UpdateRegion()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
      ' The shared renderer draws each tip with its enabled state, at the same bounds used to
      ' build the region.
      Dim renderer As IToolkitRenderer = ToolkitManager.GetInstance().Renderer

      If mManager IsNot Nothing Then
        For Each tip As KeyTip In mManager
          renderer.DrawKeyTip(e.Graphics, tip.Bounds, tip.Text, tip.Enabled)
        Next
      End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      If m.Msg = Win32.WM_NCHITTEST Then
        ' HTTRANSPARENT sends mouse input to whatever window lies below the overlay.
        m.Result = New IntPtr(-1) ' HTTRANSPARENT
        Return
      End If

      MyBase.WndProc(m)
    End Sub

  End Class
End Namespace
