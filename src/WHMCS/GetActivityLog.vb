' Holds two integer limits and an action string, with defaults of 0, 25 and "getactivitylog".
' Unlike the other request classes shown, it inherits nothing and declares Action itself.
Namespace WHMCS
    Public Class GetActivityLog

#Region " PROPERTIES "


        Private _LimitStart As Integer = 0
        Public Property LimitStart() As Integer
            Get
                Return _LimitStart
            End Get
            Set(ByVal value As Integer)
                _LimitStart = value
            End Set
        End Property

        Private _LimitNum As Integer = 25
        Public Property LimitNum() As Integer
            Get
                Return _LimitNum
            End Get
            Set(ByVal value As Integer)
                _LimitNum = value
            End Set
        End Property

        ''' <summary>
        ''' The parameterless constructor keeps this value. The three-argument constructor replaces
        ''' it with whatever is passed.
        ''' </summary>
        Private _Action As String = "getactivitylog"
        Public Property Action() As String
            Get
                Return _Action
            End Get
            Set(ByVal value As String)
                _Action = value
            End Set
        End Property

#End Region

#Region " METHODS "


        Public Sub New()
            'do nothing
        End Sub

        Public Sub New( _
            ByVal LimitStart As Integer, _
            ByVal LimitNum As Integer, _
            ByVal Action As String)

            ' All three fields are overwritten, so passing Nothing or "" for Action replaces the
            ' default name as well.
            _LimitStart = LimitStart
            _LimitNum = LimitNum
            _Action = Action
        End Sub
#End Region

    End Class
End Namespace
