' Holds the inputs for temperature, time and slope analysis as settable properties, each starting
' at False or 0, with no logic of its own.
Imports System.Xml.Serialization
<Serializable()>
Public Class TechSubItem
    Inherits ModelBase
#Region "属性"

#End Region

#Region "用于求斜率的参数"
    Public Property IsOpen As Boolean = False
    Public Property OpenSlope As Boolean = False
    '温度段，温度斜率分析，均用到
    '斜率===================================================
    Public Property Temp As Decimal = 0
    ''' <summary>
    ''' Nothing here checks that From is below To.
    ''' </summary>
    Public Property TempFrom As Decimal = 0
    Public Property TempTo As Decimal = 0

    '时间段分析
    Public Property TimeFrom As Decimal = 0
    Public Property TimeTo As Decimal = 0

    '某温度的时间斜率，温度斜率分析
    Public Property SlopeFrom As Decimal = 0
    Public Property SlopeTo As Decimal = 0
#End Region


End Class
