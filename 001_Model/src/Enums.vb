' Declares shared model-layer types: an attribute carrying a title, a unit and merge and draw
' flags, plus enumerations for drawing styles, mouse operations, analysis kinds and byte order.
' None of them hold logic or shared state.
Imports System.Xml.Serialization

''' <summary>
''' With no AttributeUsage, language defaults apply: any target, once per target, and inherited.
''' </summary>
Public Class Attr
    Inherits Attribute
#Region "属性"
    ''' <summary>
    ''' 标题
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Title As String
    ''' <summary>
    ''' 合并，可以将多个对象的这个属性合并为一个
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Merge As Boolean
    ''' <summary>
    ''' 单位
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Unit As String
    ''' <summary>
    ''' 需要绘制
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NeedDraw As Boolean
#End Region
End Class

''' <summary>
''' Enums nested in this module can be named without the pub prefix.
''' </summary>
Public Module pub
Public Enum DrawType

    曲线 = &H1
    折线 = &H2
    路径 = &H3
End Enum

''' <summary>
''' Values run 1 to 12, then 14 and 15, so 13 cast to MO matches no named member.
''' </summary>
Public Enum MO

    缩放 = 1
    两时刻间升温速率 = 2
    两温度间升温速率 = 3

    温度标注 = 4
    时间标注 = 5
    斜率标注 = 6

    温区线调整 = 7
    曲线调整 = 8
    文字标注 = 9

    删除鼠标左侧曲线 = 10
    删除鼠标右侧曲线 = 11

    添加截取分析 = 12

    ''' <summary>
    ''' 水平线
    ''' </summary>
    ''' <remarks>全局温度分析用</remarks>
    水平线 = 14
    垂直线 = 15
End Enum



End Module

''' <summary>
''' The first four members take implicit values 0 to 3, and the rest start at 100.
''' </summary>
Public Enum TechStyle
    升温段
    以上时间 '以上温度/时间
    峰值温度 '峰值温度/时间
    降温段
    预热区峰值 = 100
    主波峰值 = 101
    副波峰值 = 102
    主波浸锡时间 = 103
    副波浸锡时间 = 104
End Enum

''' <summary>
''' Values form blocks: Reflow 0 to 7, Wave from 100 and Global from 200. Some StringValue texts
''' repeat across blocks, so the text alone does not identify one member.
''' </summary>
Public Enum TechStyleEx
    <StringValue("预热区")>
    Reflow预热区

    <StringValue("恒温区")>
    Reflow恒温区

    <StringValue("回流区")>
    Reflow回流区

    <StringValue("峰值温度")>
    Reflow峰值温度

    <StringValue("降温区")>
    Reflow降温区

    <StringValue("最大正斜率和负斜率")>
    Reflow最大正斜率和负斜率

    <StringValue("温度段分析")>
    Reflow温度段分析

    <StringValue("回流区2")>
    Reflow回流区2

    <StringValue("预热区")>
    Wave预热区 = 100

    <StringValue("波峰区")>
    Wave波峰区 = 101

    <StringValue("峰谷区")>
    Wave峰谷区 = 102

    <StringValue("升温区")>
    Global升温区 = 200

    <StringValue("保温区")>
    Global保温区 = 201

    <StringValue("区间温度")>
    Global区间温度 = 202

    <StringValue("峰值温度")>
    Global峰值温度 = 203

    <StringValue("降温段")>
    Global降温段 = 204

End Enum

Public Enum endianEnum
    bigEndian
    littleEndian
End Enum

<Serializable()>
 Public Enum AnalyType
    TempZone
    TempUp
End Enum
