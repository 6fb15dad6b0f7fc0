''' <summary>
''' Serializable base that gives each model a name, which ToString shows, and a fresh GUID key.
''' </summary>
<Serializable()>
Public Class ModelBase

    Public Property Name As String
    Public Property ObjKey As String = Guid.NewGuid().ToString()


    Public Overrides Function ToString() As String
        Return Name
    End Function


End Class
