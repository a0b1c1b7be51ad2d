Namespace Widgets

    ''' <summary>Represents small glyph-like buttons which can be used for decorational/functional purposes.</summary>
    Public Class RepeatButton
        Inherits GlyphButton

        ''' <summary>
        ''' Adds no behaviour; the glyph type is passed through to GlyphButton.
        ''' </summary>
        Public Sub New(ByVal _Type As GlyphButtonType)
            MyBase.New(_Type)
        End Sub

    End Class
End Namespace
