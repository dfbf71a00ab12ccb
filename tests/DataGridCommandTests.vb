Imports GalvaVik.Designer.CustomDataGrid

Public Class DataGridCommandTests

    ''' <summary>
    ''' Stores the sum of the two arguments in ReturnObj, where SendCommand leaves it for the
    ''' caller.
    ''' </summary>
    Private Sub AddArgs(ByVal command As DataGridCommand)
        command.ReturnObj = CInt(command.Args(0)) + CInt(command.Args(1))
    End Sub

    <Fact>
    Public Sub SendCommandHandsTheHandlersResultBack()
        Dim command As New DataGridCommand(CommandType.Text, New Object() {2, 3})
        AddHandler command.SendCommandEvent, AddressOf AddArgs
        command.SendCommand()
        Assert.Equal(5, command.ReturnObj)

        ' With no handler attached SendCommand still completes and ReturnObj stays Nothing.
        Dim unheard As New DataGridCommand(CommandType.Text, New Object() {2, 3})
        unheard.SendCommand()
        Assert.Null(unheard.ReturnObj)
    End Sub

End Class
