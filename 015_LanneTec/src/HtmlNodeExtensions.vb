' Adds DOM-style lookups to HtmlAgilityPack nodes. Both return lazy descendant sequences filtered
' by element name, and neither inspects a name attribute.
Imports System.Collections.Generic
Imports HtmlAgilityPack

Public Module HtmlNodeExtensions
    Function GetElementsByName(parent As HtmlNode, name As String) As IEnumerable(Of HtmlNode)
        Return parent.Descendants().Where(Function(node) node.Name = name)
    End Function

    Function GetElementsByTagName(parent As HtmlNode, name As String) As IEnumerable(Of HtmlNode)
        Return parent.Descendants(name)
    End Function
End Module
