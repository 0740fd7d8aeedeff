' Theme classes for XML serialization: a header holds the name and version, and colors are written
' as Color elements inside Colors, with Id and Value as attributes.
Option Strict On
Imports System.Xml.Serialization

Public Class claXMLCubeTheme

    Public Property ThemeHeader As claXMLCubeThemeHeader

    <XmlArray("Colors")> _
    <XmlArrayItem("Color")> _
    Public Property Colors As List(Of claXMLThemeColor)

End Class


Public Class claXMLCubeThemeHeader

    Public Property Name As String = ""
    Public Property Version As Integer = 1

End Class


Public Class claXMLThemeColor

    <XmlAttribute()> _
    Public Property Id As String = ""

    <XmlAttribute()> _
    Public Property Value As String = ""

    ''' <summary>
    ''' XmlIgnore keeps Color out of the XML, so only the Value string is stored.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Color As Drawing.Color

End Class
