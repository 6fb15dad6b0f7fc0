''' <summary>
''' Plain data holders: LineInfo carries one line's points, styling, path and temperature bounds,
''' and DataPostion holds a current row that starts at zero.
''' </summary>
Public Class LineInfo
Public Line() As PointF
Public Color As Color
Public PenWidth As Single
Public Display As Boolean
Public GP As Drawing2D.GraphicsPath
Public Drawtype As pub.DrawType
Public Invalid As Boolean
Public ForeCastLine() As PointF
Public MaxTemp As Decimal
Public MinTemp As Decimal
End Class

Public Class DataPostion
    Public Property CurrDataRow As Integer = 0
End Class
