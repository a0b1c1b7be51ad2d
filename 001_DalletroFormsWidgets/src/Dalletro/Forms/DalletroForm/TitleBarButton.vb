' Holds one caption button's kind and its rectangle; the theme's Layout writes Bounds and painting
' and hit testing read it back, while ButtonType picks the glyph drawn and can change after
' construction.
Imports Dalletro.Forms.Widgets
Namespace Global.Dalletro.Forms.DalletroForm
    Public Class TitleBarButton
        Private oBounds As Rectangle
        Private oButtonType As TitleBarButtonType

        Public Sub New(ByVal _Type As TitleBarButtonType)
            oButtonType = _Type
        End Sub
        Public Property Bounds() As Rectangle
            Get
                Return oBounds
            End Get
            Set(ByVal Value As Rectangle)
                oBounds = Value
            End Set
        End Property

        Public Property ButtonType() As TitleBarButtonType
            Get
                Return oButtonType
            End Get
            Set(ByVal value As TitleBarButtonType)
                oButtonType = value
            End Set
        End Property
    End Class
End Namespace
