' Pairs each swatch's bounds with its colour. Also keeps the picker's colours in a typed list that
' lays out the owning picker again after every change. Add, Insert and removal through
' CollectionBase end in the On...Complete hooks, and each hook calls RefreshLayout.
Namespace Widgets
    Public Class ColorPickerItem

        Sub New(ByVal _Bounds As Rectangle, ByVal _Color As Color)
            Me.Bounds = _Bounds
            Me.Color = _Color
        End Sub

        Private _Bounds As Rectangle
        Public Property Bounds() As Rectangle
            Get
                Return _Bounds
            End Get
            Set(ByVal value As Rectangle)
                _Bounds = value
            End Set
        End Property

        Private _Color As Color
        Public Property Color() As Color
            Get
                Return _Color
            End Get
            Set(ByVal value As Color)
                _Color = value
            End Set
        End Property

    End Class

    Public Class ColorCollection
        Inherits CollectionBase

        Public Sub New(ByVal _ColorPicker As ColorPicker)
            oColorPicker = _ColorPicker
        End Sub

        ''' <summary>
        ''' Each completed change rebuilds the picker's swatches, so no item keeps bounds from an
        ''' older colour list.
        ''' </summary>
        Protected Overrides Sub OnClearComplete()
            MyBase.OnClearComplete()
            oColorPicker.RefreshLayout()
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            MyBase.OnInsertComplete(index, value)
            oColorPicker.RefreshLayout()
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            MyBase.OnRemoveComplete(index, value)
            oColorPicker.RefreshLayout()
        End Sub

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Color
            Get
                Dim oObj As Object = List(iIndex)
                ' A Nothing entry, which the typed Add and Insert cannot store, reads as the
                ' default empty Color. An index out of range throws from the underlying list.
                Return If(oObj Is Nothing, New Color(), DirectCast(oObj, Color))
            End Get
        End Property

        Public Sub Insert(ByVal iIndex As Integer, ByVal oItem As Color)
            List.Insert(iIndex, oItem)
        End Sub

        Public Sub Add(ByVal oItem As Color)
            List.Add(oItem)
        End Sub

        ''' <summary>
        ''' Set once by the constructor and used by every change hook.
        ''' </summary>
        Private oColorPicker As ColorPicker

    End Class
End Namespace
