' Base for request objects: Action becomes the lowercased runtime type name; ResponseType defaults
' to XML.
Namespace WHMCS
Public Class APIBaseType
    Public Property ResponseType As API.ResponseTypes = API.ResponseTypes.XML
    Public Property Action As String = "NOTSET"

    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        Action = Me.GetType().Name.ToLower
    End Sub

End Class
End Namespace
