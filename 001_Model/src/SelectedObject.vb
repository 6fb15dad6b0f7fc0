''' <summary>
''' Records a picked object, a point index and a cursor. The constructor seeds LastP from the
''' AssistBase point at Index, or puts a DataPostion's row into LastP.X; any other object leaves
''' LastP at its default.
''' </summary>
Public Class SelectedObject
    Public Obj As Object
    Public Index As Integer = 0
    Public LastP As PointF
    Public cur As Cursor
    Public Sub New(ByVal x As Object, ByVal i As Integer, ByVal c As Cursor)
        Obj = x
        Index = i
        cur = c
        If TypeOf (Obj) Is AssistBase Then
            LastP = CType(x, AssistBase).PT(Index)
        ElseIf TypeOf (Obj) Is DataPostion Then
            LastP.X = CType(x, DataPostion).CurrDataRow
        End If
    End Sub
End Class
