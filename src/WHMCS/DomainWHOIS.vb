' Describes a request carrying a domain name, whose Action is set to its own lower-cased class
' name.
Namespace WHMCS
    Public Class DomainWHOIS : Inherits APIBaseType

#Region " PROPERTIES "


        Private _Domain As String
        Public Property Domain() As String
            Get
                Return _Domain
            End Get
            Set(ByVal value As String)
                _Domain = value
            End Set
        End Property

#End Region

#Region " METHODS "


        Private Sub Init()
            ' For this class Action becomes "domainwhois". A derived class gets its own name,
            ' lower-cased by the current culture.
            Me.Action = Me.GetType().Name.ToLower
        End Sub

        Public Sub New()
            _Domain = ""


            Init()
        End Sub

        Public Sub New( _
            ByVal Domain As String)

            _Domain = ""

            Init()

            _Domain = Domain

        End Sub
#End Region

    End Class
End Namespace
