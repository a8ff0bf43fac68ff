' Stand-in for MSXML2 (Microsoft XML Core Services 3.0) over System.Xml, with only the members the
' programs call. VB binds the MSXML names (createElement, setAttribute, appendChild, save, ...) to the
' System.Xml members of the same name; what System.Xml lacks is added here: childNodes.length, and
' appending a node that another document created, which MSXML allows.
Imports System.Xml

Public Class DOMDocument30
    Inherits XmlDocument

    Public Overrides Function CreateElement(ByVal prefix As String, ByVal localName As String, ByVal namespaceURI As String) As XmlElement
        Return New IXMLDOMElement(prefix, localName, namespaceURI, Me)
    End Function

    Public Overrides Function CreateComment(ByVal data As String) As XmlComment
        Return New IXMLDOMComment(data, Me)
    End Function

    Public Overrides Function AppendChild(ByVal newChild As XmlNode) As XmlNode
        Return MyBase.AppendChild(IXMLDOMElement.Adopt(Me, newChild))
    End Function
End Class

Public Class IXMLDOMElement
    Inherits XmlElement

    Protected Friend Sub New(ByVal prefix As String, ByVal localName As String, ByVal namespaceURI As String, ByVal doc As XmlDocument)
        MyBase.New(prefix, localName, namespaceURI, doc)
    End Sub

    ''' <summary>
    ''' A node of another document is moved into this one: taken from its old parent and copied
    ''' into the owner document.
    ''' </summary>
    Friend Shared Function Adopt(ByVal doc As XmlDocument, ByVal newChild As XmlNode) As XmlNode
        If newChild Is Nothing OrElse newChild.OwnerDocument Is doc Then Return newChild
        If newChild.ParentNode IsNot Nothing Then newChild.ParentNode.RemoveChild(newChild)
        Return doc.ImportNode(newChild, True)
    End Function

    Public Overrides Function AppendChild(ByVal newChild As XmlNode) As XmlNode
        Return MyBase.AppendChild(Adopt(OwnerDocument, newChild))
    End Function

    Public Overrides Function InsertBefore(ByVal newChild As XmlNode, ByVal refChild As XmlNode) As XmlNode
        Return MyBase.InsertBefore(Adopt(OwnerDocument, newChild), refChild)
    End Function

    Public Shadows ReadOnly Property childNodes As IXMLDOMNodeList
        Get
            Return New IXMLDOMNodeList(MyBase.ChildNodes)
        End Get
    End Property
End Class

Public Class IXMLDOMComment
    Inherits XmlComment

    Protected Friend Sub New(ByVal data As String, ByVal doc As XmlDocument)
        MyBase.New(data, doc)
    End Sub
End Class

Public Class IXMLDOMNodeList
    Private ReadOnly nodes As XmlNodeList

    Friend Sub New(ByVal nodes As XmlNodeList)
        Me.nodes = nodes
    End Sub

    Public ReadOnly Property length As Integer
        Get
            Return nodes.Count
        End Get
    End Property

    ''' <summary>
    ''' Nothing past the last node, as MSXML.
    ''' </summary>
    Public Function item(ByVal index As Integer) As XmlNode
        Return nodes.Item(index)
    End Function
End Class
