''' <summary>
''' Base of the chart assist objects: their points, and a copy made through CreateInstance.
''' </summary>
Public MustInherit Class AssistBase
    Public PT() As PointF

    ''' <summary>
    ''' The copy comes from the subclass's CreateInstance and gets the points in an array of its own.
    ''' </summary>
    Public Function Clone() As Object
        Dim ret As AssistBase = CreateInstance()
        ret.PT = DirectCast(PT.Clone(), PointF())
        Return ret
    End Function

    Protected MustOverride Function CreateInstance() As AssistBase
End Class
