Imports System.Runtime.CompilerServices
Imports System.Xml

Namespace Symeren
''' <summary>
''' Lets Product's XML reading call GetElementsByTagName on the XmlNode that an XmlNodeList index
''' returns (it is always an element there).
''' </summary>
Friend Module XmlNodeExtensions
    <Extension()>
    Friend Function GetElementsByTagName(node As XmlNode, name As String) As XmlNodeList
        Return DirectCast(node, XmlElement).GetElementsByTagName(name)
    End Function
End Module
End Namespace
