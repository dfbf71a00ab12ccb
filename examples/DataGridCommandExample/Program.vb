Imports GalvaVik.Designer.CustomDataGrid

''' <summary>
''' Sends a DataGridCommand with the numbers given; the handler sums them into ReturnObj.
''' </summary>
Module Program

    ''' <summary>
    ''' CDec converts each string argument by the current culture, so "2" and "3.5" sum to 5.5 and a
    ''' non-numeric argument throws InvalidCastException.
    ''' </summary>
    Private Sub SumArgs(ByVal command As DataGridCommand)
        command.ReturnObj = command.Args.Sum(Function(arg) CDec(arg))
    End Sub

    Sub Main(ByVal args() As String)
        ' The command type and at least one number are required; otherwise the program exits with
        ' code 2.
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: DataGridCommandExample.exe <command type> <number>...")
            Environment.Exit(2)
        End If

        ' Enum.Parse matches names case-sensitively and throws ArgumentException for an unknown
        ' name.
        Dim commandType As CommandType = CType([Enum].Parse(GetType(CommandType), args(0)), CommandType)
        Dim command As New DataGridCommand(commandType, args.Skip(1).Cast(Of Object)().ToArray())
        ' The handler is attached before SendCommand, so ReturnObj holds the sum when it is
        ' printed.
        AddHandler command.SendCommandEvent, AddressOf SumArgs
        command.SendCommand()
        Console.WriteLine(command.Command.ToString() & "(" & String.Join(", ", command.Args) & ") returned " & command.ReturnObj.ToString())
    End Sub

End Module
