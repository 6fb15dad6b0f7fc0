''' <summary>
''' Covers the process spec: GetItem lookup by stage, and a Clone that copies Items into a new list
''' of new TechItem objects keeping their keys. It also covers the display texts of stages, specs
''' and ovens, and GetValue failing on a stage value the enumeration does not define.
''' </summary>
Public Class TechTests
    Private Shared Function NewItem(ByVal ex As TechStyleEx, ByVal temp As Decimal) As TechItem
        Return New TechItem With {.StyleEx = ex, .Temp = temp}
    End Function

    <Fact>
    Public Sub GetItemGivesFirstItemOfStageOrNothing()
        Dim t As New Tech
        t.Items.Add(NewItem(TechStyleEx.Reflow预热区, 150))
        t.Items.Add(NewItem(TechStyleEx.Wave波峰区, 250))
        t.Items.Add(NewItem(TechStyleEx.Wave波峰区, 260))
        ' Two items share Wave波峰区, and the 250 one was added first, so GetItem returns it rather
        ' than the 260 one.
        Assert.Equal(250D, t.GetItem(TechStyleEx.Wave波峰区).Temp)
        Assert.Null(t.GetItem(TechStyleEx.Global降温段))
    End Sub

    <Fact>
    Public Sub CloneIsDeepCopy()
        Dim t As New Tech With {.Name = "T1", .type = 2, .Tinning = 1.5D, .MaxPWI = 80, .IsCurr = True}
        t.Items.Add(NewItem(TechStyleEx.Reflow回流区, 230))
        Dim c = DirectCast(t.Clone(), Tech)
        Assert.Equal(t.Name, c.Name)
        Assert.Equal(t.ObjKey, c.ObjKey)
        Assert.Equal(2, c.type)
        Assert.Equal(1.5D, c.Tinning)
        Assert.Equal(80D, c.MaxPWI)
        Assert.True(c.IsCurr)
        ' The items must be distinct objects and the list a separate one, so adding to the copy's
        ' list leaves the source with one item.
        Assert.NotSame(t.Items(0), c.Items(0))
        Assert.Equal(TechStyleEx.Reflow回流区, c.Items(0).StyleEx)
        Assert.Equal(230D, c.Items(0).Temp)
        Assert.Equal(t.Items(0).ObjKey, c.Items(0).ObjKey)
        c.Items.Add(New TechItem)
        Assert.Single(t.Items)
    End Sub

    <Fact>
    Public Sub DisplayTexts()
        Assert.Equal("波峰区", StringValue.GetValue(TechStyleEx.Wave波峰区))
        ' ToString appends (Current) only when IsCurr is set, while RealConfig shows just its
        ' name.
        Assert.Equal("T1(Current)", New Tech With {.Name = "T1", .IsCurr = True}.ToString())
        Assert.Equal("T1", New Tech With {.Name = "T1"}.ToString())
        Assert.Equal("Oven1(Current)", New Oven With {.Name = "Oven1", .IsCurr = True}.ToString())
        Assert.Equal("C1", New RealConfig With {.Name = "C1"}.ToString())
    End Sub

    <Fact>
    Public Sub GetValueOfUndefinedStageThrows()
        Assert.ThrowsAny(Of Exception)(Function() StringValue.GetValue(CType(999, TechStyleEx)))
    End Sub
End Class
