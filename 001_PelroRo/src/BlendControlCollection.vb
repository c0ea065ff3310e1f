''' <summary>
''' A typed list of BlendObject items, built on CollectionBase, that reports each change through an
''' event. Add inserts at the current count, which appends, and the base class then calls
''' OnInsertComplete, which raises ChildAdded. Remove goes through the same base list, so
''' OnRemoveComplete raises ChildRemoved once the item is gone. Setting Item by index replaces the
''' entry and raises ChildChanged with the new value and its position.
''' </summary>
Public Class BlendControlCollection : Inherits CollectionBase

     Public Sub Add(ByVal control As BlendObject)
        List.Insert(List.Count, control)
    End Sub

    Public Sub Remove(ByVal control As BlendObject)
        List.Remove(control)
    End Sub

    Default Public Property Item(ByVal index As Integer) As BlendObject
        Get
            Return DirectCast(List.Item(index), BlendObject)
        End Get
        Set(ByVal value As BlendObject)
            List.Item(index) = value
            RaiseEvent ChildChanged(value, index)
        End Set
    End Property

    Public Event ChildRemoved(ByVal child As BlendObject)
    Public Event ChildAdded(ByVal child As BlendObject)
    Public Event ChildChanged(ByVal child As BlendObject, ByVal index As Integer)
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        MyBase.OnRemoveComplete(index, value)
        RaiseEvent ChildRemoved(CType(value, BlendObject))
    End Sub
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        MyBase.OnInsertComplete(index, value)
        RaiseEvent ChildAdded(CType(value, BlendObject))
    End Sub
End Class
