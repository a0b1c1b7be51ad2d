' Declares caption-button actions and title-bar button kinds, plus IFormTheme, the contract a form
' theme fulfils for a DalletroForm. A theme reports border and title-bar sizes and lays out the
' form within a rectangle. It also paints the background, frame and title bar, supplies the border
' region path and caption colours, and resolves hit tests.
Imports Dalletro.Forms.Widgets
Namespace Global.Dalletro.Forms.DalletroForm
    Public Enum CaptionButtonAction
        Close
        Minimize
        Maximize
        Restore
    End Enum

    ''' <summary>
    ''' Implemented by themes that lay out, paint and hit-test a DalletroForm.
    ''' </summary>
    Public Interface IFormTheme
        Event RedrawNeeded()
        ReadOnly Property BorderWidth() As Integer
        ReadOnly Property BorderHeight() As Integer
        ReadOnly Property TitleBarHeight() As Integer
        Sub Layout(ByVal oFormRect As Rectangle, ByVal oForm As DalletroForm)
        Sub DrawBackground(ByVal e As PaintEventArgs, ByVal oRect As System.Drawing.Rectangle)
        Function GetBorderRegionPath(ByVal oRect As System.Drawing.Rectangle) As System.Drawing.Drawing2D.GraphicsPath
        Sub DrawForm(ByVal g As Graphics, ByVal oForm As DalletroForm, ByVal oRect As Rectangle)
        ''' <summary>
        ''' Answers a hit test as a plain Integer code for a point, given the form and its
        ''' rectangle.
        ''' </summary>
        Function GetHitTest(ByVal oPt As Point, ByVal oForm As DalletroForm, ByVal oRect As Rectangle) As Integer
        Sub DrawTitleBarBackGround(ByVal g As Graphics, ByVal oRect As System.Drawing.Rectangle, ByVal bActive As Boolean)
        ReadOnly Property ActiveFormCaptionColor1() As System.Drawing.Color
        ReadOnly Property ActiveFormCaptionColor2() As System.Drawing.Color
        ReadOnly Property InactiveFormCaptionColor() As System.Drawing.Color
    End Interface

    Public Enum TitleBarButtonType
        Close
        Minimize
        Restore
        Maximize
    End Enum
End Namespace
