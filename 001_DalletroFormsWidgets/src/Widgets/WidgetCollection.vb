' Keeps an ordered list of child widgets for one ContainerBase and wires each child to that
' container as it arrives. Add and Insert go through CollectionBase, whose insert hook sets the
' child's parent container and host surface and then calls OnPreRender. The remove hook clears the
' container's current and active child references and calls OnPostRender. Each single change
' raises ContentChanged with Add or Remove, while AddRange and RemoveRange mute those through a
' shared flag and raise one Refresh at the end.
Namespace Widgets
    ''' <summary>
    ''' Contains a collection of widgets.
    ''' </summary>
    <Serializable()> _
    <System.ComponentModel.ListBindable(False)> _
    Public Class WidgetCollection
        Inherits System.Collections.CollectionBase

        Public Event ContentChanged As System.ComponentModel.CollectionChangeEventHandler

        ''' <summary>
        ''' While False, the insert and remove hooks raise no ContentChanged; the range methods
        ''' clear it for the duration of a batch.
        ''' </summary>
        Private bCanRaiseEvent As Boolean = True

        Public Sub New(ByVal _ParentWidget As ContainerBase)
            oRelatedWidget = _ParentWidget
        End Sub

        Private oRelatedWidget As ContainerBase
        ''' <summary>
        ''' Gets an object that can be used to synchronize access to the WidgetCollection.
        ''' </summary>
        Public ReadOnly Property SyncRoot() As Object
            Get
                Return MyBase.List.SyncRoot
            End Get
        End Property

        Public Function ToArray() As WidgetBase()
            Dim oArray As WidgetBase()
            ' ReDim to Count - 1 gives Count slots; on an empty collection the bound is -1, which
            ' yields a zero-length array.
            ReDim oArray(Me.Count - 1)
            List.CopyTo(oArray, 0)

            Return oArray
        End Function

        ''' <summary>
        ''' Gets a Widget by it's index in the collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal i As Integer) As WidgetBase
            Get
                Return DirectCast(MyBase.List(i), WidgetBase)
            End Get
        End Property

        ''' <summary>
        ''' Adds a Widget to the collection
        ''' </summary>
        Public Function Add(ByVal oWidget As WidgetBase) As Integer
            Return Me.List.Add(oWidget)
        End Function

        Public Overloads Sub Remove(ByVal oWidget As WidgetBase)
            Me.List.Remove(oWidget)
        End Sub

        Public Overloads Function Contains(ByVal oWidget As WidgetBase) As Boolean
            Return Me.List.Contains(oWidget)
        End Function

        Public Overloads Sub Insert(ByVal oWidget As WidgetBase, ByVal iIndex As Integer)
            ' Takes the widget first and the index second, the reverse of IList.Insert; the insert
            ' hook still runs.
            MyBase.List.Insert(iIndex, oWidget)
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            Dim oWidget As WidgetBase = CType(value, WidgetBase)
            ' Parent and host surface are assigned before OnPreRender runs, so that hook already
            ' sees both.
            oWidget.ParentContainer = oRelatedWidget
            oWidget.HostSurface = oRelatedWidget.HostSurface
            oWidget.OnPreRender()
            If bCanRaiseEvent Then _
                RaiseEvent ContentChanged(Me, New System.ComponentModel.CollectionChangeEventArgs(System.ComponentModel.CollectionChangeAction.Add, value))
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            MyBase.OnRemoveComplete(index, value)
            ' A removed child no longer takes the container's mouse events or stays its active one.
            If oRelatedWidget.oCurrentItem Is value Then oRelatedWidget.oCurrentItem = Nothing
            If oRelatedWidget.oActiveWidget Is value Then oRelatedWidget.oActiveWidget = Nothing
            ' OnPostRender runs after the container references are cleared; for a
            ' WidgetControlHost it takes the hosted control off the surface.
            CType(value, WidgetBase).OnPostRender()
            ' A Remove notification carries the former index, while an Add notification carries
            ' the widget itself.
            If bCanRaiseEvent Then _
                RaiseEvent ContentChanged(Me, New System.ComponentModel.CollectionChangeEventArgs(System.ComponentModel.CollectionChangeAction.Remove, index))
        End Sub

        Public Function IndexOf(ByVal oWidget As WidgetBase) As Integer
            Return MyBase.List.IndexOf(oWidget)
        End Function

        Public Sub AddRange(ByVal oItems As WidgetBase())
            ' Mutes per-item Add events so listeners get a single Refresh for the whole batch.
            bCanRaiseEvent = False
            Dim oWidget As WidgetBase
            For Each oWidget In oItems
                Me.Add(oWidget)
            Next
            bCanRaiseEvent = True
            RaiseEvent ContentChanged(Me, _
                New System.ComponentModel.CollectionChangeEventArgs(System.ComponentModel.CollectionChangeAction.Refresh, Nothing))
        End Sub

        Public Sub RemoveRange(ByVal oItems As WidgetBase())
            bCanRaiseEvent = False
            Dim oWidget As WidgetBase
            Try
                For Each oWidget In oItems
                    Me.Remove(oWidget)
                Next
            Finally
                ' Restores event raising even when a Remove throws; the exception then skips the
                ' Refresh below.
                bCanRaiseEvent = True
            End Try
            RaiseEvent ContentChanged(Me, _
                New System.ComponentModel.CollectionChangeEventArgs(System.ComponentModel.CollectionChangeAction.Refresh, Nothing))
        End Sub
    End Class
End Namespace
