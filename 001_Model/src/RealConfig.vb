''' <summary>
''' Named group of four temperature values, with the name and key coming from ModelBase.
''' </summary>
Public Class RealConfig
    Inherits ModelBase
    Public Property MaxTemp As Decimal
    Public Property MinTemp As Decimal
    Public Property ToTemp As Decimal
    Public Property UpTemp As Decimal

End Class
