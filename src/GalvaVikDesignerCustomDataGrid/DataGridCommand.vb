''' <summary>
''' Carries a command kind and its argument array to any handler of SendCommandEvent; SendCommand
''' raises the event with this object, so handlers read Command and Args and can store a result in
''' ReturnObj, which the caller reads after SendCommand returns.
''' </summary>
Public Class DataGridCommand

    ' Local variables
    Private _command As CommandType
    Private _args() As Object
    Private _returnObj As Object

    Public Sub New(ByVal command As CommandType, ByVal args() As Object)
        _command = command
        ' The array is kept as passed, not copied.
        _args = args
    End Sub

    ' Event that fires when the command is generated
    Public Event SendCommandEvent(ByVal command As DataGridCommand)

#Region "interface"
    Public ReadOnly Property Args() As Object()
        Get
            Return _args
        End Get
    End Property

    Public ReadOnly Property Command() As CommandType
        Get
            Return _command
        End Get
    End Property

    Public Property ReturnObj() As Object
        Get
            Return _returnObj
        End Get
        Set(ByVal Value As Object)
            _returnObj = Value
        End Set
    End Property

#End Region

    Public Sub SendCommand()
        ' With no handler attached, nothing runs and ReturnObj keeps its earlier value.
        RaiseEvent SendCommandEvent(Me)
    End Sub

End Class
