''' <summary>
''' Checks that Clone of LabelInfo and TwoPointInfo copies every value that was set, and that
''' changing the copy leaves the source unchanged. It also checks that SelectedObject sets LastP
''' from the point its index picks.
''' </summary>
Public Class AssistTests
    <Fact>
    Public Sub LabelCloneIsIndependentCopy()
        Dim l As New LabelInfo With {.P1 = New PointF(1, 2), .p2 = New PointF(3, 4), .Tp = 7}
        Dim c = DirectCast(l.Clone(), LabelInfo)
        Assert.Equal(l.P1, c.P1)
        Assert.Equal(l.p2, c.p2)
        Assert.Equal(7, c.Tp)
        c.P1 = New PointF(9, 9)
        Assert.Equal(New PointF(1, 2), l.P1)
    End Sub

    <Fact>
    Public Sub TwoPointCloneKeepsRange()
        Dim t As New TwoPointInfo With {.StartX = 10, .EndX = 20}
        Dim c = DirectCast(t.Clone(), TwoPointInfo)
        Assert.Equal(10D, c.StartX)
        Assert.Equal(20D, c.EndX)
        c.StartX = 5
        Assert.Equal(10D, t.StartX)
    End Sub

    <Fact>
    Public Sub SelectedObjectTakesGrabbedPoint()
        Dim l As New LabelInfo With {.P1 = New PointF(1, 2), .p2 = New PointF(3, 4)}
        ' Index 1 picks p2, so LastP is (3, 4). For a DataPostion at index 0, the X of LastP
        ' carries CurrDataRow, 42 here.
        Assert.Equal(New PointF(3, 4), New SelectedObject(l, 1, Nothing).LastP)
        Dim d As New DataPostion With {.CurrDataRow = 42}
        Assert.Equal(42.0F, New SelectedObject(d, 0, Nothing).LastP.X)
    End Sub
End Class
