' An untyped list of objects over CollectionBase that reports changes through ContentChanged. Each
' single insert raises an Add action carrying the item, and each removal raises a Remove action
' carrying its former index. AddRange raises one Refresh after all its items, not one event per
' item, using bCanRaiseEvent as the switch that silences the per-insert events.
Imports System.ComponentModel

Namespace Widgets
<Serializable()> _
Public Class ObjectCollection
	Inherits CollectionBase

	#Region "Properties"
    Public Event ContentChanged As CollectionChangeEventHandler

    Dim bCanRaiseEvent As Boolean = True

    Public ReadOnly Property SyncRoot() As Object
        Get
            Return MyBase.List.SyncRoot
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal i As Int32) As Object
        Get
            ' An index at or past Count yields Nothing rather than throwing; a negative index is
            ' passed on to the underlying list.
            If i < Count Then
                Return List.Item(i)
            End If
            Return Nothing
        End Get
    End Property
	#End Region

	#Region "Public Methods"
    Public Function Add(ByVal oObj As Object) As Int32
        Return List.Add(oObj)
    End Function

    Public Sub Remove(ByVal oObj As Object)
        List.Remove(oObj)
    End Sub

    Public Function Contains(ByVal oObj As Object) As Boolean
        Return List.Contains(oObj)
    End Function

    ''' <summary>
    ''' The arguments come in object-then-index order, the reverse of IList.Insert.
    ''' </summary>
    Public Sub Insert(ByVal oObj As Object, ByVal iIndex As Int32)
        List.Insert(iIndex, oObj)
    End Sub

    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As [Object])
        If bCanRaiseEvent = True Then
            RaiseEvent ContentChanged(Me, New CollectionChangeEventArgs(CollectionChangeAction.Add, value))
        End If
    End Sub

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As [Object])
        MyBase.OnRemoveComplete(index, value)
        RaiseEvent ContentChanged(Me, New CollectionChangeEventArgs(CollectionChangeAction.Remove, index))
    End Sub

    Public Function IndexOf(ByVal oObj As Object) As Int32
        Return List.IndexOf(oObj)
    End Function

    Public Sub AddRange(ByVal oItems() As Object)
        ' Only insert events check this flag; removals raise their event regardless.
        bCanRaiseEvent = False
        For Each oObj As Object In oItems
            Add(oObj)
        Next
        bCanRaiseEvent = True
        RaiseEvent ContentChanged(Me, New CollectionChangeEventArgs(CollectionChangeAction.Refresh, Nothing))
    End Sub
    #End Region
End Class

End Namespace
