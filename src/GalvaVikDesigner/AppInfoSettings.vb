''' <summary>
''' The options of the open application, held as an OptionGroup tree. Current has no options
''' until an application's options are given to it, and then every option reads as Nothing.
''' </summary>
Public Class AppInfoSettings

    Private Shared ReadOnly _current As New AppInfoSettings

    Private _options As OptionGroup

    Public Shared ReadOnly Property Current() As AppInfoSettings
        Get
            Return _current
        End Get
    End Property

    ''' <summary>The application's option tree; Nothing when no application is open.</summary>
    Public Property Options() As OptionGroup
        Get
            Return _options
        End Get
        Set(ByVal value As OptionGroup)
            _options = value
        End Set
    End Property

    ''' <summary>
    ''' The value of the first option of this name, looked for in the group named groupName or,
    ''' when groupName is Nothing, anywhere in the tree. An option without a value gives its
    ''' default value; a missing option gives Nothing.
    ''' </summary>
    Public Function GetOptionValue(ByVal optionName As String, ByVal groupName As String, ByVal ignoreCase As Boolean) As Object
        Dim found As [Option] = FindOption(_options, optionName, groupName, ignoreCase)
        If found Is Nothing Then Return Nothing
        If found.value Is Nothing Then Return found.defaultvalue
        Return found.value
    End Function

    ''' <summary>As GetOptionValue, with defaultValue when the option or its value is missing.</summary>
    Public Function GetOptionString(ByVal optionName As String, ByVal groupName As String, ByVal defaultValue As String, ByVal ignoreCase As Boolean) As String
        Dim value As Object = GetOptionValue(optionName, groupName, ignoreCase)
        If value Is Nothing Then Return defaultValue
        Return value.ToString()
    End Function

    Private Shared Function FindOption(ByVal group As OptionGroup, ByVal optionName As String, ByVal groupName As String, ByVal ignoreCase As Boolean) As [Option]
        If group Is Nothing Then Return Nothing
        Dim comparison As StringComparison = If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        If (groupName Is Nothing OrElse String.Equals(group.name, groupName, comparison)) AndAlso group.option IsNot Nothing Then
            For Each opt As [Option] In group.option
                If String.Equals(opt.name, optionName, comparison) Then Return opt
            Next
        End If
        If group.optiongroup IsNot Nothing Then
            For Each child As OptionGroup In group.optiongroup
                Dim found As [Option] = FindOption(child, optionName, groupName, ignoreCase)
                If found IsNot Nothing Then Return found
            Next
        End If
        Return Nothing
    End Function

End Class
