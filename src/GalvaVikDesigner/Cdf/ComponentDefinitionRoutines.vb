Imports GalvaVik.Designer.Cdf.Generated

Namespace Cdf

''' <summary>
''' Converts between the attribute groups that the designer edits and the xsd-generated types
''' that are serialized.
''' </summary>
Public NotInheritable Class ComponentDefinitionRoutines

  ''' <summary>
  ''' Attribute key whose ArrayList of items is written to the SpecifiedItems element instead of as
  ''' a name/value attribute.
  ''' </summary>
  Private Const SpecifiedItemsAttribute As String = "SpecifiedItems"

  ''' <summary>
  ''' Only shared members, so no instance is ever created.
  ''' </summary>
  Private Sub New()
  End Sub

  ''' <summary>The member of that name, such as "Page"; any other text throws ArgumentException.</summary>
  Public Shared Function ConvertToComponentType(ByVal typeName As String) As ComponentType
    ' Enum.Parse is case-sensitive and also takes a numeric string, so "1" gives Page.
    Return CType([Enum].Parse(GetType(ComponentType), typeName), ComponentType)
  End Function

  Public Shared Function ConvertToComponentSubType(ByVal subTypeName As String) As ComponentSubType
    Return CType([Enum].Parse(GetType(ComponentSubType), subTypeName), ComponentSubType)
  End Function

  ''' <summary>Nothing for no bindings, so no empty wrapper is written.</summary>
  Public Shared Function ConvertToXmlEventBindings(ByVal eventBindings As ArrayList) As EventBindingType()
    If eventBindings Is Nothing OrElse eventBindings.Count = 0 Then Return Nothing
    ' Every element must be an EventBindingType, or the typed ToArray throws InvalidCastException.
    Return CType(eventBindings.ToArray(GetType(EventBindingType)), EventBindingType())
  End Function

  Public Shared Function ConvertFromXmlEventBindings(ByVal eventBindings As EventBindingType()) As ArrayList
    ' A compositor read back never has a Nothing eventBindings list, so an empty list round-trips
    ' as Nothing and then an empty list.
    If eventBindings Is Nothing Then Return New ArrayList()
    ' The new list holds the array's elements, not the array itself.
    Return New ArrayList(eventBindings)
  End Function

  ''' <summary>Serializes everything the compositor holds.</summary>
  Public Shared Function ConvertToXmlCompositor(ByVal compositor As ComponentAttributeGroup) As ContainedComponentType
    Dim contained As New ContainedComponentType
    ' Name goes into its own element and is skipped in the loop below so it is not written twice.
    contained.Name = compositor.Name

    Dim attributes As New List(Of RecordInfoNVType)
    For Each de As DictionaryEntry In compositor.GetAttributes()
      If de.Key.ToString() = SpecifiedItemsAttribute Then
        Dim items As New List(Of String)
        For Each item As Object In CType(de.Value, ArrayList)
          items.Add(item.ToString())
        Next
        contained.SpecifiedItems = items.ToArray()
      ElseIf de.Key.ToString() <> "Name" Then
        Dim attribute As New RecordInfoNVType
        attribute.Name = de.Key.ToString()
        ' A Nothing value leaves Value Nothing, and an enum is written by name through ToString.
        If de.Value IsNot Nothing Then attribute.Value = de.Value.ToString()
        attributes.Add(attribute)
      End If
    Next
    ' Empty lists stay Nothing so their wrapper elements are left out.
    If attributes.Count > 0 Then contained.Attributes = attributes.ToArray()

    Dim passThroughs As New List(Of PassThroughNVType)
    For Each de As DictionaryEntry In compositor.PassthroughList
      Dim passThrough As New PassThroughNVType
      passThrough.Name = de.Key.ToString()
      passThrough.Value = CType(de.Value, PassthroughValue).Value
      passThrough.Type = CType(de.Value, PassthroughValue).PassThroughValueType
      passThroughs.Add(passThrough)
    Next
    If passThroughs.Count > 0 Then contained.PassThroughs = passThroughs.ToArray()

    contained.EventBindings = ConvertToXmlEventBindings(compositor.eventBindings)

    ' A QueryDefinition with an empty whereClauses dictionary still gives a zero-length array,
    ' unlike the attribute and passthrough lists.
    If compositor.QueryDefinition IsNot Nothing AndAlso compositor.QueryDefinition.whereClauses IsNot Nothing Then
      Dim whereClauses As New List(Of WhereClauseType)
      ' SortedList values come out in key order, so clauses are written by their key. Each value
      ' must be a Hashtable.
      For Each clause As Hashtable In compositor.QueryDefinition.whereClauses.Values
        Dim where As New WhereClauseType
        ' A missing key reads as Nothing from the Hashtable, and CStr keeps it Nothing.
        where.Position = CStr(clause("Position"))
        where.TableAlias = CStr(clause("TableAlias"))
        where.Field = CStr(clause("Field"))
        ' A missing "Operator" keeps the field's default, EqualTo.
        where.Operator = ParseOrKeep(clause("Operator"), where.Operator)
        ' The operand is built only when either operand key exists; otherwise it stays Nothing and
        ' no Operand element is written.
        If clause.ContainsKey("Operand.Type") OrElse clause.ContainsKey("Operand.Value") Then
          where.Operand = New OperandType
          where.Operand.Type = ParseOrKeep(clause("Operand.Type"), where.Operand.Type)
          where.Operand.Value = CStr(clause("Operand.Value"))
        End If
        where.ForeignKey = CStr(clause("ForeignKey"))
        where.CompareDFKA = ParseOrKeep(clause("CompareDFKA"), where.CompareDFKA)
        where.IgnoreBlankString = ParseOrKeep(clause("IgnoreBlankString"), where.IgnoreBlankString)
        whereClauses.Add(where)
      Next
      contained.WhereClauses = whereClauses.ToArray()
    End If

    Return contained
  End Function

  ''' <summary>The enum member named by value, or current when value is Nothing.</summary>
  Private Shared Function ParseOrKeep(Of T)(ByVal value As Object, ByVal current As T) As T
    If value Is Nothing Then Return current
    ' Unknown text throws ArgumentException, matching names case-sensitively.
    Return CType([Enum].Parse(GetType(T), value.ToString()), T)
  End Function

  ''' <summary>Rebuilds the compositor; its parent is left for the caller to set.</summary>
  Public Shared Function ConvertFromXmlCompositor(ByVal contained As ContainedComponentType) As ComponentAttributeGroup
    Dim compositor As New ComponentAttributeGroup(Nothing)
    ' Name is added first, so it is the first key in the ordered dictionary.
    compositor.CreateOrUpdateAttribute("Name", contained.Name)
    If contained.Attributes IsNot Nothing Then
      For Each attribute As RecordInfoNVType In contained.Attributes
        compositor.CreateOrUpdateAttribute(attribute.Name, attribute.Value)
      Next
    End If
    If contained.SpecifiedItems IsNot Nothing Then
      ' Items are kept as an ArrayList of strings, the form ConvertToXmlCompositor casts back.
      compositor.GetAttributes().Add(SpecifiedItemsAttribute, New ArrayList(contained.SpecifiedItems))
    End If
    If contained.PassThroughs IsNot Nothing Then
      For Each passThrough As PassThroughNVType In contained.PassThroughs
        ' The typed overload keeps each passthrough's stored type instead of defaulting it.
        compositor.AddOrModifyProperty(passThrough.Name, passThrough.Value, passThrough.Type)
      Next
    End If
    ' The new compositor's event bindings replace any list it held.
    compositor.eventBindings = ConvertFromXmlEventBindings(contained.EventBindings)
    If contained.WhereClauses IsNot Nothing Then
      compositor.QueryDefinition = New ComponentDefinitionTypes.QueryDefinition
      For i As Integer = 0 To contained.WhereClauses.Length - 1
        Dim where As WhereClauseType = contained.WhereClauses(i)
        Dim clause As New Hashtable
        clause("Position") = where.Position
        clause("TableAlias") = where.TableAlias
        clause("Field") = where.Field
        ' Enum fields are stored as member names, which ParseOrKeep parses back on the way out.
        clause("Operator") = where.Operator.ToString()
        ' Operand keys are added only when an operand exists, so converting back creates no empty
        ' operand.
        If where.Operand IsNot Nothing Then
          clause("Operand.Type") = where.Operand.Type.ToString()
          clause("Operand.Value") = where.Operand.Value
        End If
        clause("ForeignKey") = where.ForeignKey
        clause("CompareDFKA") = where.CompareDFKA.ToString()
        clause("IgnoreBlankString") = where.IgnoreBlankString.ToString()
        ' The key is the array index, not Position, so the SortedList restores the array's order
        ' when written again.
        compositor.QueryDefinition.whereClauses.Add(i, clause)
      Next
    End If
    Return compositor
  End Function

End Class

End Namespace
