Imports System.Xml
Namespace Xml
''' <summary>
''' Helper voor het ontleden van Xml documenten
''' </summary>
''' <remarks></remarks>
Public Class Helpers
    ''' <summary>
    ''' Probeer de XML String om te zetten in Hashtable items 
    ''' </summary>
    ''' <param name="XmlString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ParseXml(ByVal XmlString As String) As Hashtable
        'Xml in heel XmlDocument gooien
        Dim xdoc As XmlDocument = New XmlDocument()
        'Geen externe entiteiten ophalen
        xdoc.XmlResolver = Nothing
        ' With no resolver, no external DTD or entity is fetched. LoadXml still throws on
        ' malformed text, and ParseXml passes that exception on to the caller.
        xdoc.LoadXml(XmlString)
        'Pak het documentelement =  whmcsapi
        Dim node As XmlNode = xdoc.DocumentElement
        'Haal alle childnodes uit de elementnode van merst hoogste orde
        Return ToHashtable(node)

    End Function
    ''' <summary>
    ''' Deserialize de xml richting een vooraf aangemaakte hash tabel
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToHashtable(ByVal node As XmlNode) As Hashtable
        ' Each child's name is a key. A single text child gives its string value, and an element
        ' with no children gives Nothing. For example <a><b>1</b><c><d>x</d></c></a> gives {b:"1",
        ' c:{d:"x"}}. A repeated key whose first value is a Hashtable becomes a List(Of
        ' Hashtable), where a later text-only occurrence is added as {#text:"..."}. If the first
        ' value is a string, later duplicates are dropped.
        Dim h As New Hashtable
        'Nodes in een variabele zetten
        Dim xnode As XmlNode
        'Key
        Dim key As String
        'Value
        Dim value As Object
        'De lijst met de herhaalde nodes
        Dim NodeList As List(Of Hashtable)
        'Eerste node
        Dim FirstNode As Hashtable
        'Schoon lijstbestand
        Dim NewNodeList As List(Of Hashtable)

        'Alle childnodes langsgaan
        For Each xnode In node.ChildNodes
            'Stel de key in
            key = xnode.Name
            'Stel de waarde in
            value = Nothing
            'Heeft de node onderliggende nodes?
            If xnode.HasChildNodes Then
                'Ja, heeft children
                'Bevat de node meerdere nodes?
                If xnode.ChildNodes.Count > 1 Then
                    ' Two or more children always give a nested table, even text mixed with
                    ' elements; the text then appears under "#text". A lone CDATA child also lands
                    ' here and is stored as "#cdata-section".
                    value = ToHashtable(xnode)
                Else
                    'Is de onderliggende Node textnode?
                    If xnode.ChildNodes(0).NodeType = XmlNodeType.Text Then
                        'Ja, is text
                        value = xnode.ChildNodes(0).Value
                    Else
                        'Nee, heeft nodes
                        value = ToHashtable(xnode)
                    End If
                End If
            Else
                'Nee, geen children, pak de string waarde
                value = xnode.Value
            End If
            'Is de key al eerder uitgelezen?
            If h.ContainsKey(key) Then
                If TypeOf value Is String Then value = ToHashtable(xnode)
                'Ja, haal de lijst naar voren
                If TypeOf (h(key)) Is List(Of Hashtable) Then
                    'Pak de lijst uit af
                    NodeList = DirectCast(h(key), List(Of Hashtable))
                    'Add the value to the list
                    NodeList.Add(value)
                    'Pas de waarde nogmaals toe
                    h(key) = NodeList
                ElseIf TypeOf (h(key)) Is Hashtable Then
                    'Maak een lijst aan
                    NewNodeList = New List(Of Hashtable)
                    'Plaats de Hesh in de lijst
                    FirstNode = DirectCast(h(key), Hashtable)
                    'Add de eerste waarde
                    NewNodeList.Add(FirstNode)
                    'Add de nieuwe
                    NewNodeList.Add(value)
                    'Pas de waarde nogmaals toe
                    h(key) = NewNodeList

                End If
            Else
                'Nee, voeg nieuwe entiteit toe
                h.Add(key, value)
            End If

        Next
        ' Hashtable does not keep insertion order, so converting back to XML may reorder siblings.
        Return h
    End Function
    ''' <summary>
    ''' overloads, geeft ook de xml header mee
    ''' </summary>
    ''' <param name="Hash">De te converteren hashtable</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HashtableToXmlandWrapper(ByVal Hash As Hashtable) As String
        'In XML wrapper zetten
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<whmcsapi version=""5.0.3"">" & vbCrLf & Helpers.HashtableToXml(Hash) & "</whmcsapi>"
    End Function
    ''' <summary>
    ''' zet een hash tabel waardenpaar in xml formaat
    ''' alle elementen zitten onderaan (valid mogelijk) en alle onderliggende zijn childs.
    ''' </summary>
    ''' <param name="Hash">De aan te leveren tabel</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HashtableToXml(ByVal Hash As Hashtable) As String
        ' Values are escaped; keys are written as element names as they are.
        Dim Result As String = ""
        ' Declared as Object, so Key and Value on each DictionaryEntry are late bound; this relies
        ' on Option Strict Off.
        Dim entry As Object
        'Roep de entries op uit de hashtable
        For Each entry In Hash
            If TypeOf (entry.Value) Is Hashtable Then
                'recursive call
                Result &= String.Format("<{0}>{1}</{0}>", entry.Key, Helpers.HashtableToXml(CType(entry.Value, Hashtable))) & vbCrLf
                Continue For
            ElseIf TypeOf (entry.Value) Is List(Of Hashtable) Then
                ' A repeated element is written once per table in the list.
                For Each item As Hashtable In entry.Value
                    Result &= String.Format("<{0}>{1}</{0}>", entry.Key, Helpers.HashtableToXml(If(item, New Hashtable))) & vbCrLf
                Next
            ElseIf entry.Key = "#text" Then
                Result &= System.Security.SecurityElement.Escape(Convert.ToString(entry.Value))
            ElseIf entry.Key = "#comment" Then
                Result &= String.Format("<!--{0}-->", entry.Value)
            ElseIf entry.Key = "#cdata-section" Then
                'Voeg de #cdata muss
                Result &= String.Format("<![CDATA[{0}]]>", entry.Value) & vbCrLf
                ' The #cdata-section key that ToHashtable creates for a CDATA-only element is
                ' written back as a CDATA block, not as an element.
                Continue For
            Else
                'Voeg een ongelooflijk naar xml-te-schrijven-genot toe
                Result &= String.Format("<{0}>{1}</{0}>", entry.Key, System.Security.SecurityElement.Escape(Convert.ToString(entry.Value))) & vbCrLf
            End If
        Next
        Return Result
    End Function
End Class
End Namespace
