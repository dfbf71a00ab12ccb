Namespace Cdf

''' <summary>
''' Plain types that the component definition's callers pass in.
''' </summary>
Public Class ComponentDefinitionTypes

  ''' <summary>An attribute or passthrough name with the value SelectCompositors looks for.</summary>
  Public Class NameValuePair
    Public Name As String
    Public Value As String

    Public Sub New(ByVal name As String, ByVal value As String)
      Me.Name = name
      Me.Value = value
    End Sub
  End Class

  ''' <summary>
  ''' The query of a compositor. Each where clause is a Hashtable keyed by the WhereClauseType
  ''' member names, with the operand's as "Operand.Type" and "Operand.Value"; the clauses are
  ''' kept by position.
  ''' </summary>
  Public Class QueryDefinition
    Public whereClauses As IDictionary = New SortedList()
  End Class

End Class

End Namespace
