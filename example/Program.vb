''' <summary>
''' Keeps a process spec and an oven in the XML store in the folder given, then reads them back.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        ' DATAPATH is shared and must be set before any Insert or Select. The first command-line
        ' argument is required, since running without one makes args(0) fail.
        MyDataBase.DATAPATH = args(0)

        Dim t As New Tech With {.Name = "Lead-free reflow", .IsCurr = True}
        t.Items.Add(New TechItem With {.StyleEx = TechStyleEx.Reflow预热区, .TempFrom = 150, .TempTo = 180, .TimeFrom = 60, .TimeTo = 120})
        t.Items.Add(New TechItem With {.StyleEx = TechStyleEx.Reflow回流区, .TempFrom = 217, .TimeFrom = 45, .TimeTo = 90})
        t.Items.Add(New TechItem With {.StyleEx = TechStyleEx.Reflow峰值温度, .MaxTempFrom = 235, .MaxTempTo = 250})
        Dim o As New Oven With {.Name = "Oven1", .Speed = 80, .IsCurr = True}
        o.Zone.Add(New ZoneInfo("Z1", 40, 160, 160))
        o.Zone.Add(New ZoneInfo("Z2", 40, 190, 190))
        o.Zone.Add(New ZoneInfo("Z3", 40, 245, 245))
        ' Both inserts run before anything is read back, so the loops below see what was just
        ' stored. The two printed numbers are the results Insert returns.
        Console.WriteLine("Insert Tech: {0}, Oven: {1}", MyDataBase.Insert(t), MyDataBase.Insert(o))

        For Each rt In MyDataBase.SelectAll(Of Tech)()
            Console.WriteLine("Tech {0}", rt)
            For Each i In rt.Items
                ' Fields a stage leaves unset, such as TempTo of the reflow stage, print as their
                ' default value.
                Console.WriteLine("  {0}: temp {1}-{2}, time {3}-{4}, peak {5}-{6}", StringValue.GetValue(i.StyleEx),
                                  i.TempFrom, i.TempTo, i.TimeFrom, i.TimeTo, i.MaxTempFrom, i.MaxTempTo)
            Next
        Next
        ' The oven is fetched by the same name that was passed to Insert.
        Dim ro = MyDataBase.Select(Of Oven)("Oven1")
        Console.WriteLine("Oven {0}, speed {1}", ro, ro.Speed)
        For Each z In ro.Zone
            Console.WriteLine("  {0}: length {1}, temp {2}/{3}", z.Name, z.Len, z.Temp, z.Temp2)
        Next
    End Sub
End Module
