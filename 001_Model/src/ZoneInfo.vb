''' <summary>
''' One oven zone: name, length, two temperatures, and the entry time as text. The four-argument
''' constructor chains to the two-argument one for length and temperature.
''' </summary>
Public Class ZoneInfo
    Public Property Name As String
    Public Property Len As Integer
    Public Property Temp As Integer
    Public Property InTime As String
    Public Property Temp2 As Integer

    Public Sub New()

    End Sub
    Public Sub New(ByVal l As Integer, ByVal t As Integer)
        Len = l
        Temp = t
    End Sub
    Public Sub New(ByVal nm As String, ByVal l As Integer, ByVal t As Integer, ByVal T2 As Integer)
        Me.New(l, t)
        Temp2 = T2
        Name = nm
    End Sub
End Class
