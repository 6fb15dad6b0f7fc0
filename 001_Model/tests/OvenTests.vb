''' <summary>
''' Round-trips an Oven with two zones through the store in a fresh temporary folder, deleted at the
''' end. Insert is expected to return 1, and Select by name should bring back the key, speed and
''' zones in order, while IsCurr comes back False.
''' </summary>
Public Class OvenTests
    <Fact>
    Public Sub OvenWithZonesIsStoredAndReadBack()
        MyDataBase.DATAPATH = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim o As New Oven With {.Name = "Oven1", .Speed = 80, .IsCurr = True}
        o.Zone.Add(New ZoneInfo("Z1", 30, 180, 185))
        o.Zone.Add(New ZoneInfo(40, 240))
        Assert.Equal(1, MyDataBase.Insert(o))

        Dim r = MyDataBase.Select(Of Oven)("Oven1")
        Assert.Equal(o.ObjKey, r.ObjKey)
        Assert.Equal(80, r.Speed)
        Assert.False(r.IsCurr)
        Assert.Equal(2, r.Zone.Count)
        Assert.Equal("Z1", r.Zone(0).Name)
        Assert.Equal(30, r.Zone(0).Len)
        Assert.Equal(185, r.Zone(0).Temp2)
        Assert.Equal(240, r.Zone(1).Temp)
        IO.Directory.Delete(MyDataBase.DATAPATH, True)
    End Sub
End Class
