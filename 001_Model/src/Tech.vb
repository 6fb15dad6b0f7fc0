' Defines a serializable process recipe: Tech names a profile and owns a list of TechItem stages,
' each holding temperature, time, slope and wave limits plus sub-items. GetItem finds a stage by
' its StyleEx. Both classes clone themselves, so a copied Tech gets its own TechItem objects.
' StringValue is an attribute that attaches a text value to enum members and reads it back.
Imports System.Xml.Serialization

<Serializable()>
Public Class Tech
    Inherits ModelBase
    Implements ICloneable

#Region "Params"
    Public Property type As Integer

    Public Property Tinning As Decimal

    Public Property Items As New List(Of TechItem)


    Public MaxPWI As Decimal


    ''' <summary>
    ''' Runtime-only flag kept out of XML; it changes only the ToString label, yet Clone still
    ''' copies it.
    ''' </summary>
    <XmlIgnore()>
    Public IsCurr As Boolean = False
#End Region

#Region "Functions"

    Public Overrides Function ToString() As String
        Return Name & If(IsCurr, "(Current)", "")
    End Function
    ''' <summary>
    ''' Linear scan that returns the first stage whose StyleEx matches; with duplicates the later
    ''' ones are never reached, and Nothing comes back when none match.
    ''' </summary>
    Public Function GetItem(ByVal s As TechStyleEx) As TechItem
        For Each i As TechItem In Me.Items
            If i.StyleEx = s Then Return i
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Each member is copied by hand, so a new Tech member must also be added here. ObjKey is
    ''' copied too, so the clone keeps the source's key, while Items gets a fresh list of cloned
    ''' stages.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New Tech
        ret.type = Me.type
        ret.MaxPWI = Me.MaxPWI
        ret.IsCurr = Me.IsCurr
        ret.ObjKey = Me.ObjKey
        ret.Name = Me.Name
        ret.Items = New List(Of TechItem)
        ret.Tinning = Me.Tinning
        For Each i As TechItem In Items
            ret.Items.Add(DirectCast(i.Clone(), TechItem))
        Next
        Return ret
    End Function
#End Region
End Class

Public Class StringValue
    Inherits Attribute
    Public Property Value As String
    Public Property Info As String
    Public Sub New(ByVal v As String)
        Value = v
    End Sub
    Public Shared Function GetValue(ByVal ev As [Enum]) As String
        Dim tp = ev.GetType
        ' The enum member must carry a StringValue attribute; the value comes from the first one
        ' returned for that member's field.
        Return DirectCast(tp.GetField(ev.ToString).GetCustomAttributes(GetType(StringValue), False)(0), StringValue).Value
    End Function
End Class


<Serializable()>
Public Class TechItem
    Inherits ModelBase
    Implements ICloneable
#Region "Params"

    <Attr(Merge:=False, Title:="名称", Unit:="")>
    Public Property Title As String
    Public Property Style As TechStyle = TechStyle.升温段
    Public Property StyleEx As TechStyleEx = TechStyleEx.Reflow预热区

    Public Property Temp As Decimal = 0
    Public Property StartTemp As Decimal = 0
    Public Property TempFrom As Decimal = 0
    Public Property TempTo As Decimal = 0
    Public Property CalcInteval As Decimal = 0

    Public Property TimeFrom As Decimal = 0
    Public Property TimeTo As Decimal = 0
    Public Property TimeLen As Decimal = 0
    Public Property SlopeFrom As Decimal = 0
    Public Property SlopeTo As Decimal = 0

    Public Property WavePeekDiff As Decimal = 0

    Public Property FirstWaveTimeFrom As Decimal = 0
    Public Property FirstWaveTimeTo As Decimal = 0

    Public Property FirstWaveTempFrom As Decimal = 0
    Public Property FirstWaveTempTo As Decimal = 0

    Public Property SecondWaveTimeFrom As Decimal = 0
    Public Property SecondWaveTimeTo As Decimal = 0
    Public Property SecondWaveTempFrom As Decimal = 0
    Public Property SecondWaveTempTo As Decimal = 0

    Public Property MaxTempFrom As Decimal = 0
    Public Property MaxTempTo As Decimal = 0
    Public Property MaxStartTemp As Decimal = 0
    Public Property MaxTempDiff As Decimal = 0

    Public Property EnableMaxMinSlope As Boolean = True

    Public Property Subs As New List(Of TechSubItem)
    Public Property Visible As Boolean
    <NonSerialized()> _
    Public Tag As Object
#End Region

#Region "Functions"
    Public Sub New()
    End Sub
    Public Sub New(ByVal t As TechStyle)
        Style = t
    End Sub
    Public Overrides Function ToString() As String
        Return StyleEx.ToString
    End Function
    ''' <summary>
    ''' Reflection copies every public property, including Name and ObjKey. List properties such as
    ''' Subs are assigned by reference, so both items share one list. Tag is a field, not a
    ''' property, so it stays Nothing in the copy.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New TechItem
        Dim tp As Type = Me.GetType
        Dim plist As Reflection.PropertyInfo() = tp.GetProperties
        For Each p As Reflection.PropertyInfo In plist
            p.SetValue(ret, p.GetValue(Me, Nothing), Nothing)
        Next
        Return ret
    End Function

#End Region
End Class
