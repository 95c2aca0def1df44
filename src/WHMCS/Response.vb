Imports System.Xml
Imports System.Xml.Linq
Imports System.Linq
Imports System.Collections
Imports System.Collections.Generic
Namespace WHMCS
''' <summary>
''' De response zoals deze door WHMCS wordt teruggegeven
''' </summary>
''' <remarks></remarks>
Public Class Response
    ''' <summary>
    ''' De naam van de module zoals deze door de .Debug routine wordt opgesomt
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.Response"
    ''' <summary>
    ''' De uitgevoerde Action, zoals teruggegeven door WHMCS
    ''' </summary>
    ''' <remarks></remarks>
    Private _Action As String = ""
    ''' <summary>
    ''' De uitgevoerde Action, zoals teruggegeven door WHMCS
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property
    ''' <summary>
    ''' De status van de uitgevoerde opdracht
    ''' </summary>
    ''' <remarks></remarks>
    Private _Success As Boolean = False
    ''' <summary>
    ''' De success of fail van de uitgevoerde opdracht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Success() As Boolean
        Get
            Return _Success
        End Get
        Set(ByVal value As Boolean)
            _Success = value
        End Set
    End Property

    ''' <summary>
    ''' Totaal aantal teruggegeven client records
    ''' </summary>
    ''' <remarks></remarks>
    Private _TotalResults As Integer = 0

    ''' <summary>
    ''' Totaal aantal teruggegeven client records
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TotalResults() As Integer
        Get
            Return _TotalResults
        End Get
        Set(ByVal value As Integer)
            _TotalResults = value
        End Set
    End Property

    ''' <summary>
    ''' Start nummer (limit start, default is 0)
    ''' </summary>
    ''' <remarks></remarks>
    Private _StartNumber As Integer = 0

    ''' <summary>
    ''' Start nummer (limit start, default is 0)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartNumber() As Integer
        Get
            Return _StartNumber
        End Get
        Set(ByVal value As Integer)
            _StartNumber = value
        End Set
    End Property


    ''' <summary>
    ''' Aantal teruggegeven records (limit num, default is 10)
    ''' </summary>
    ''' <remarks></remarks>
    Private _NumberReturned As Integer = 0
    ''' <summary>
    ''' Aantal teruggegeven records (limit num, default is 10)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NumberReturned() As Integer
        Get
            Return _NumberReturned
        End Get
        Set(ByVal value As Integer)
            _NumberReturned = value
        End Set
    End Property


    ''' <summary>
    ''' De originele XML response
    ''' </summary>
    ''' <remarks></remarks>
    Private _Xml As String = ""
    ''' <summary>
    ''' De originele XML response
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Bij het instellen van de Xml meta data wordt geprobeerd de waardenpaarden te ontleden</remarks>
    Public Property Xml() As String
        Get
            Return _Xml
        End Get
        Set(ByVal value As String)
            ' Setting Xml parses it again straight away. TryParseXml runs before
            ' TryRetrieveVariables. Errors is only appended to and never cleared, so messages pile
            ' up across assignments.
            _Xml = value
            TryParseXml()
            TryRetrieveVariables()

        End Set
    End Property
    ''' <summary>
    ''' Een lijst met de gevangen fouten
    ''' </summary>
    ''' <remarks>Bij ontbreken is de lijst leeg</remarks>
    Private _Errors As String = ""
    ''' <summary>
    ''' Een lijst met de gevangen fouten
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Bij ontbreken is de lijst leeg</remarks>
    Public ReadOnly Property Errors() As String
        Get
            Return _Errors
        End Get
    End Property

#Region " CLIENTS "
    ''' <summary>
    ''' De teruggegeven producten als tekst
    ''' </summary>
    ''' <remarks></remarks>
    Private _Test As String = ""
    ''' <summary>
    ''' De teruggegeven producten als tekst
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Test() As String
        Get
            Return _Test
        End Get
    End Property



    ''' <summary>
    ''' De lijst met Clients
    ''' </summary>
    ''' <remarks></remarks>
    Private _Clients As Data.Clients = Nothing

    ''' <summary>
    ''' De lijst met Clients
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Clients() As Data.Clients
        Get
            Return _Clients
        End Get
    End Property


    Private _ClientDetails As Data.ClientDetails = Nothing

    ''' <summary>
    ''' De client details
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClientDetails() As Data.ClientDetails
        Get
            Return _ClientDetails
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Alle soorten berichten (userdefined)
    ''' </summary>
    ''' <remarks></remarks>
    Private _Message As String = ""


    ''' <summary>
    ''' Alle soorten berichten (userdefined)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Message() As String
        Get
            Return _Message
        End Get
    End Property

#Region " RETURNED VARIABLES "
    ''' <summary>
    ''' De opgesommeerde waardeparen welke tijdens het deserialiseren van het bericht worden ingevuld
    ''' </summary>
    ''' <remarks></remarks>
    Private _ReturnedVariables As Hashtable = Nothing
    ''' <summary>
    ''' De opgesommeerde waardeparen welke tijdens het deserialiseren van het bericht worden ingevuld
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ReturnedVariables() As Hashtable
        Get
            Return _ReturnedVariables
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Bestuurder
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Bestuurder
    ''' </summary>
    ''' <param name="Action"></param>
    ''' <param name="Success"></param>
    ''' <param name="TotalResults"></param>
    ''' <param name="StartNumber"></param>
    ''' <param name="NumberReturned"></param>
    ''' <param name="Xml"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Action As String, ByVal Success As Boolean, ByVal TotalResults As Integer, ByVal StartNumber As Integer, ByVal NumberReturned As Integer, ByVal Xml As String)
        ' This constructor writes the Xml field directly and does not parse it, so Clients,
        ' ClientDetails, ReturnedVariables and Test stay at their defaults.
        _Action = Action
        _Success = Success
        _TotalResults = TotalResults
        _StartNumber = StartNumber
        _NumberReturned = NumberReturned
        _Xml = Xml
    End Sub

#Region " XDOCUMENT XML VARIABLES "
    ''' <summary>
    ''' Lees de XML header info en pas deze instelling aan
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TryParseXml()
        ' Every name uses the empty namespace, so only elements without a namespace in the reply
        ' are matched.
        Dim Ns As XNamespace = XNamespace.Get("")
        Dim whmcsapi As XName = Ns.GetName("whmcsapi")
        Dim actionName As XName = Ns.GetName("action")
        Dim result As XName = Ns.GetName("result")
        Dim totalResultsName As XName = Ns.GetName("totalresults")
        Dim numreturned As XName = Ns.GetName("numreturned")
        Dim startNumberName As XName = Ns.GetName("startnumber")
        Dim products As XName = Ns.GetName("products")
        Dim clientsName As XName = Ns.GetName("clients")
        Dim client As XName = Ns.GetName("client")
        ' A new reply drops the clients and client details read from an earlier one.
        _Clients = Nothing
        _ClientDetails = Nothing
        ' A blank or whitespace-only reply is recorded in Errors and no field is read.
        If Me.Xml.Trim = Nothing Then
            _Errors &= ",Xml Is Empty"
            Return
        End If
        ' Malformed XML is added to Errors and no field is read.
        Dim xdoc As XDocument
        Try
            xdoc = XDocument.Parse(Me.Xml)
        Catch ex As Exception
            _Errors &= "," & ex.ToString
            Return
        End Try

        Try
            _Action = CStr(xdoc.Elements(whmcsapi).Elements(actionName)(0))
            ' Success is True only when the result text equals "success" exactly, including case.
            _Success = (CStr(xdoc.Elements(whmcsapi).Elements(result)(0)) = "success")
        Catch ex As Exception
            _Errors &= "," & ex.ToString
        End Try

        Try
            ' Each count has its own Try, so a missing or non-numeric value keeps the previous
            ' number and does not stop the later reads.
            _TotalResults = CInt(xdoc.Elements(whmcsapi).Elements(totalResultsName)(0))
        Catch ex As Exception
            _Errors &= "," & ex.ToString
        End Try

        Try
            _StartNumber = CInt(xdoc.Elements(whmcsapi).Elements(startNumberName)(0))
        Catch ex As Exception
            _Errors &= "," & ex.ToString
        End Try

        Try
            _NumberReturned = CInt(xdoc.Elements(whmcsapi).Elements(numreturned)(0))
        Catch ex As Exception
            _Errors &= "," & ex.ToString
        End Try

        Try
            ' Products are not turned into objects. Each one is written as raw XML into Test,
            ' wrapped in *** markers, one per line.
            Dim prods As IEnumerable(Of XElement) = xdoc.Elements(whmcsapi).Elements(products)(0).Elements()
            ' Test is reset before the loop, so a second parse does not append to the previous
            ' product text.
            _Test = ""
            For Each pro As XElement In prods
                _Test &= "***" & pro.ToString & "***<br/>" & vbCrLf
            Next
        Catch ex As Exception
            _Errors &= ",No 'Products' Found (Exception: " & ex.ToString & ")"
        End Try

        Try
            ' This counts the children of the first clients element. With zero children, Clients
            ' stays Nothing. Data.Clients receives the whole document, not just this element.
            Dim i As Integer = xdoc.Elements(whmcsapi).Elements(clientsName)(0).Elements().Count
            _Message = "Clients Count: " & i.ToString
            'Gooi de client element naar de Data.Clients serializer
            If i > 0 Then
                _Clients = New Data.Clients(xdoc)
            End If
        Catch ex As Exception
            _Errors &= ",No 'Clients' Found (Exception: " & ex.ToString & ")"
        End Try
        Try
            Dim i As Integer = xdoc.Elements(whmcsapi).Elements(client)(0).Elements().Count
            ' Message is overwritten here, so a reply that has both blocks shows only the
            ' ClientDetails count.
            _Message = "ClientDetails Count: " & i.ToString
            'Gooi de client element naar de Data.ClientDetails serializer
            If i > 0 Then
                _ClientDetails = New Data.ClientDetails(xdoc)
            End If
        Catch ex As Exception
            _Errors &= ",No 'Clients' Found (Exception: " & ex.ToString & ")"
        End Try

        If Not xdoc Is Nothing Then xdoc = Nothing
    End Sub
#End Region

#Region " WAARDEPAREN "

    ''' <summary>
    ''' Deserialiseren van de returned Result buiten de subs om
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TryRetrieveVariables()
        ' TryParseXml makes the same check, so a blank reply adds "Xml Is Empty" to Errors twice.
        If Me.Xml.Trim = Nothing Then
            _Errors &= ",Xml Is Empty"
            Return
        End If
        Try
            ' ReturnedVariables holds the whole reply, from the document element down, as nested
            ' Hashtables. If parsing fails, the previous table is kept.
            _ReturnedVariables = Norvelin.Xml.Helpers.ParseXml(_Xml)
        Catch ex As Exception
            _Errors &= "," & ex.ToString
        End Try
    End Sub

#End Region

#Region " UTILITIES "
    ''' <summary>
    ''' Utilities voor verschillende acties
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Utilities
        ''' <summary>
        ''' Same mapping as Helpers.CheckNull: only DBNull becomes Nothing.
        ''' </summary>
        Public Shared Function CheckNull(ByVal Item As Object) As Object
            If Item Is DBNull.Value Then Return Nothing Else Return Item
        End Function

#Region " EXTENSIONS VB.NET ROUTINES EN VAKKUNDIGE ROUTINES "
        ''' <summary>
        ''' Converteer alles naar een nullable string
        ''' </summary>
        ''' <param name="test"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CStrEx(ByVal test As Object) As String
            'Bij een database null waarde
            If IsDBNull(test) Then Return "" Else Return CType(test, String)
        End Function
        Public Shared Function CBoolEx(ByVal test As Object) As Boolean
            ' Nothing in a Boolean function returns False. CType is used directly, so numeric
            ' strings are not handled specially the way Helpers.CBoolEx handles them.
            If IsDBNull(test) Then Return Nothing Else Return CType(test, Boolean)
        End Function
        Public Shared Function CIntEx(ByVal test As Object) As Integer
            ' Nothing in an Integer function returns 0, so DBNull gives 0.
            If IsDBNull(test) Then Return Nothing Else Return CType(test, Integer)
        End Function
#End Region

    End Class
#End Region

#Region " DEBUGGING flapuit"
    ''' <summary>
    ''' Verschillende debuggingsopties die eventueel later kunnen worden aangepast
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Debug
        ''' <summary>
        ''' De loglevels
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum LogLevel
            NoLogging
            Normal
            Verbose
            Debug
        End Enum
        ''' <summary>
        ''' Schrijf de tekst naar de trace uitvoer
        ''' </summary>
        ''' <param name="Text"></param>
        ''' <param name="Logtype"></param>
        ''' <param name="Level"></param>
        ''' <param name="Success"></param>
        ''' <param name="WriteToEventLog"></param>
        ''' <param name="Filename"></param>
        ''' <remarks></remarks>
        Public Shared Sub Log(ByVal Text As String, _
                  Optional ByVal Logtype As Diagnostics.EventLogEntryType = Diagnostics.EventLogEntryType.Information, _
                  Optional ByVal Level As LogLevel = LogLevel.Normal, _
                  Optional ByVal Success As Boolean = True, _
                  Optional ByVal WriteToEventLog As Boolean = True, _
                  Optional ByVal Filename As String = "", _
                  Optional ByVal WriteToConsole As Boolean = False, _
                  Optional ByVal IncludePrefix As Boolean = True, _
                  Optional ByVal IncludeTime As Boolean = True)
            'Plaats een kopie in de debug errors log
            Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)
        End Sub
    End Class
#End Region

End Class
End Namespace
