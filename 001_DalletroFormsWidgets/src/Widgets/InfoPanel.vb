' Draws a non-focusable panel with a pale-yellow gradient and rounded corners, an embedded icon at
' its top left and black, possibly multiline text beside it. InternalLayout reads the icon's size
' and fixes both the icon and text rectangles, which OnDrawForeground only reads, so layout has to
' run before painting.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Widgets
  <Widget(True)>
  Public Class InfoPanel
    Inherits ContainerBase

    Private mIconBounds As Rectangle
    Private mTextBounds As Rectangle

    Public Overrides ReadOnly Property CanFocus As Boolean
      Get
        Return False
      End Get
    End Property

    Protected Overrides Sub DrawDesignerAdornments(ByVal g As System.Drawing.Graphics)
      MyBase.DrawDesignerAdornments(g)

      ' The dashed outline is added over the base adornments only in design mode.
      If DesignMode Then
        ControlPaint.DrawBorder(g, oBounds, Color.Black, ButtonBorderStyle.Dashed)
      End If
    End Sub

    Public Overrides ReadOnly Property DefaultPadding As System.Windows.Forms.Padding
      Get
        Dim e As New Padding(2)
        Return e
      End Get
    End Property

    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
      ' The corners are rounded with radius 3. The gradient runs top to bottom from a lighter to a
      ' deeper yellow, and the same path gets a darker yellow outline.
      Dim path As GraphicsPath = Common.DrawingHelpers.GetRoundedRectPath(oBoundsWithoutMargins, 3)

      Using brush As New LinearGradientBrush(oBoundsWithoutMargins, Color.FromArgb(255, 255, 215), Color.FromArgb(255, 255, 178), LinearGradientMode.Vertical)
        e.Graphics.FillPath(brush, path)
      End Using

      Using p As New Pen(Color.FromArgb(220, 220, 65))
        e.Graphics.DrawPath(p, path)
      End Using
    End Sub

    ''' <summary>
    ''' The icon is drawn 2 px inside the margins; the text takes the padded area to its right.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
      MyBase.InternalLayout(g)
      ' The icon is loaded here only to read its size and is disposed at once.
      Using icon As Bitmap = System.Drawing.Image.FromStream(GetType(ToolboxImages).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.Widgets.hp2.png"))
        mIconBounds = New Rectangle(oBoundsWithoutMargins.Left + 2, oBoundsWithoutMargins.Top + 2, icon.Width, icon.Height)
      End Using
      ' The Max keeps the text from starting left of the padding. Example: with the margins at x 0
      ' and a 16 px wide icon, the icon's right edge is 18, so text starts at 20 unless the padded
      ' left edge lies further right.
      mTextBounds = Rectangle.FromLTRB(Math.Max(oBoundsWithoutPadding.Left, mIconBounds.Right + 2), oBoundsWithoutPadding.Top, oBoundsWithoutPadding.Right, oBoundsWithoutPadding.Bottom)
    End Sub

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
      ' The same embedded icon is drawn at its natural size, at the location fixed by
      ' InternalLayout.
      Dim icon As Bitmap = System.Drawing.Image.FromStream(GetType(ToolboxImages).Assembly.GetManifestResourceStream("Dalletro.Forms.Widgets.Widgets.hp2.png"))
      e.Graphics.DrawImageUnscaled(icon, mIconBounds.Location)

      TextRenderer.DrawText(e.Graphics, Text, Font, mTextBounds, Color.Black, TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
    End Sub

    ''' <summary>
    ''' The override exists only to attach the multiline string editor in the designer.
    ''' </summary>
    <System.ComponentModel.Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", GetType(System.Drawing.Design.UITypeEditor))>
    Public Overrides Property Text As String
      Get
        Return MyBase.Text
      End Get
      Set(value As String)
        MyBase.Text = value
      End Set
    End Property
  End Class
End Namespace
