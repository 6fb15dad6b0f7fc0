''' <summary>
''' An AssistBase with two points whose X values are exposed as Decimal StartX and EndX. The
''' constructor sizes PT to two entries, and Clone casts the base copy.
''' </summary>
Public Class TwoPointInfo
    Inherits AssistBase
    Public Property MiddleTemp As Decimal

    Public Property StartX As Decimal
        Get
            Return PT(0).X
        End Get
        Set(ByVal value As Decimal)
            ' The Decimal is narrowed to Single on storing, so any precision beyond Single is
            ' lost.
            PT(0).X = value
        End Set
    End Property

    Public Property EndX As Decimal
        Get
            Return PT(1).X
        End Get
        Set(ByVal value As Decimal)
            PT(1).X = value
        End Set
    End Property
   
    Public Sub New()
        ReDim PT(1)
    End Sub

    Public Function Clone() As AssistBase
        Return DirectCast(MyBase.Clone(), TwoPointInfo)
    End Function

    Protected Overrides Function CreateInstance() As AssistBase
        Return New TwoPointInfo
    End Function
End Class
