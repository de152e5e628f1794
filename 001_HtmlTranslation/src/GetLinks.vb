' Collects the distinct link targets of a parsed HTML document once, at construction, into two
' lists that the properties hand out directly. The constructor rejects a missing document, then
' runs two XPath queries whose text comes from the string resources. Nodes found by the first
' query are checked for five attribute names and feed Links; nodes found by the second feed
' References. Every value is trimmed and added only when no equal string is already present, so
' each list keeps first-seen order without duplicates.
Imports System.Collections
Imports HtmlAgilityPack

''' <summary>
''' Class that gets all links in a file.  Uses the htmlagilitypack
''' </summary>
Public Class GetLinks
    Private m_links As ArrayList
    ''' <summary>
    ''' Returns the list itself, so a change made by one caller is seen by every other holder of
    ''' this object.
    ''' </summary>
    Public ReadOnly Property Links() As System.Collections.ArrayList
        Get
            Return m_links
        End Get
    End Property
    Private m_references As ArrayList
    Public ReadOnly Property [References]() As System.Collections.ArrayList
        Get
            Return m_references
        End Get
    End Property
    Private m_document As HtmlAgilityPack.HtmlDocument
    Public Sub New(ByVal doc As HtmlAgilityPack.HtmlDocument)
        If doc Is Nothing Then
            Throw New ArgumentNullException(StringResources.StringLookup.ReadFromResourceString(1290))
        End If
        m_document = doc
        GetALinks()
        GetLinkReferences()
    End Sub
    Private Sub GetALinks()
        m_links = New ArrayList
        Dim nodes As HtmlNodeCollection = m_document.DocumentNode.SelectNodes(StringResources.StringLookup.ReadFromResourceString(1300))
        ' HtmlAgilityPack's SelectNodes gives Nothing when the query matches no node; the list is
        ' then left empty rather than Nothing.
        If nodes Is Nothing Then Exit Sub

        Dim linkNode As HtmlNode
        For Each linkNode In nodes
            Me.AddLinkFromAttribute(linkNode, StringResources.StringLookup.ReadFromResourceString(1414))
            Me.AddLinkFromAttribute(linkNode, StringResources.StringLookup.ReadFromResourceString(1438))
            Me.AddLinkFromAttribute(linkNode, StringResources.StringLookup.ReadFromResourceString(1450))
            Me.AddLinkFromAttribute(linkNode, StringResources.StringLookup.ReadFromResourceString(1460))
            Me.AddLinkFromAttribute(linkNode, StringResources.StringLookup.ReadFromResourceString(1476))
        Next
    End Sub
    Private Sub GetLinkReferences()
        m_references = New ArrayList
        Dim nodes As HtmlNodeCollection = m_document.DocumentNode.SelectNodes(StringResources.StringLookup.ReadFromResourceString(1492))
        If nodes Is Nothing Then Exit Sub

        Dim referenceNode As HtmlNode
        For Each referenceNode In nodes
            If m_references.Contains(referenceNode.Attributes(StringResources.StringLookup.ReadFromResourceString(1438)).Value.Trim) = False Then m_references.Add(referenceNode.Attributes(StringResources.StringLookup.ReadFromResourceString(1438)).Value.Trim)
        Next
    End Sub
    Private Sub AddLinkFromAttribute(ByVal targetNode As HtmlNode, ByVal attributeName As String)
        Dim linkAttribute As HtmlAttribute = targetNode.Attributes(attributeName)
        If linkAttribute Is Nothing Then Exit Sub
        ' The attribute that the references query reads counts as a link only on nodes of one
        ' name; the other four attributes count on any matched node.
        If attributeName = StringResources.StringLookup.ReadFromResourceString(1438) AndAlso targetNode.Name <> StringResources.StringLookup.ReadFromResourceString(1516) Then Exit Sub

        If Me.m_links.Contains(linkAttribute.Value.Trim) = False Then m_links.Add(linkAttribute.Value.Trim)
    End Sub
End Class
