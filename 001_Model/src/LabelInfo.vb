''' <summary>
''' A two-point annotation built on AssistBase. P1 and p2 read and write entries 0 and 1 of the
''' inherited PT array, and Clone copies Tp on top of the base copy.
''' </summary>
Public Class LabelInfo
    Inherits AssistBase
    Public Property Tp As Integer
    Public Property P1 As PointF
        Get
            Return PT(0)
        End Get
        Set(ByVal value As PointF)
            PT(0) = value
        End Set
    End Property

    Public Property p2 As PointF
        Get
            Return PT(1)
        End Get
        Set(ByVal value As PointF)
            PT(1) = value
        End Set
    End Property

    Public Sub New()
        ' ReDim PT(1) makes indices 0 and 1 valid, so P1 and p2 work straight after construction.
        ReDim PT(1)
    End Sub

    Public Function Clone() As Object
        Dim ret As LabelInfo = DirectCast(MyBase.Clone(), LabelInfo)
        ret.Tp = Tp
        Return ret
    End Function

    Protected Overrides Function CreateInstance() As AssistBase
        Return New LabelInfo
    End Function
End Class
