' Serializable oven description: speed, entry time, bottom-zone flag and a list of ZoneInfo.
' Length is left out of binary serialization and IsCurr out of XML, and IsCurr adds a marker to
' the displayed name.
Imports System.Xml.Serialization
<Serializable()>
Public Class Oven
    Inherits ModelBase
    Public Property type As Integer

    Public Property classify As Integer

    Public Property Speed As Integer


    Public Property InTime As Integer

    Public Property Zone As New List(Of ZoneInfo)


    Public Property HaveBottomZone As Boolean


    <NonSerialized()>
    Public Length As Integer

    <XmlIgnore()>
    Public IsCurr As Boolean = False

    Public Overrides Function ToString() As String
        Return Name & If(IsCurr, "(Current)", "")
    End Function

End Class
