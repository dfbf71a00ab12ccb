Imports GalvaVik.Designer.Cdf.Generated
Imports System.Collections.Specialized

Namespace Cdf

''' <summary>
''' One bag of attributes: the Self of a component definition or one of its compositors (a control
''' of the page). It holds named attributes, passthrough properties, event bindings and a query
''' definition. Attribute values are kept as given (text, or an ArrayList under
''' "SpecifiedItems"); GetAttribute answers with their text, so an enum gives its name.
''' </summary>
Public Class ComponentAttributeGroup

  Private parentDefinition As ComponentDefinition
  Private attributes As IDictionary = New OrderedDictionary()

  ''' <summary>Passthrough name to PassthroughValue, in the order they were added.</summary>
  Public PassthroughList As IDictionary = New OrderedDictionary()

  ''' <summary>The EventBindingType entries of this group.</summary>
  Public eventBindings As New ArrayList()

  Public QueryDefinition As ComponentDefinitionTypes.QueryDefinition

  Public Sub New(ByVal parent As ComponentDefinition)
    parentDefinition = parent
  End Sub

  Public Sub setParent(ByVal parent As ComponentDefinition)
    parentDefinition = parent
  End Sub

  ''' <summary>The live attribute dictionary; changes to it change this group.</summary>
  Public Function GetAttributes() As IDictionary
    Return attributes
  End Function

  ''' <summary>The attribute's text, or defaultVal when it is absent.</summary>
  Public Function GetAttribute(ByVal attributeName As String, Optional ByVal defaultVal As String = Nothing) As String
    If Not attributes.Contains(attributeName) OrElse attributes(attributeName) Is Nothing Then Return defaultVal
    Return attributes(attributeName).ToString()
  End Function

  Public Function IsAttributePresent(ByVal attributeName As String) As Boolean
    Return attributes.Contains(attributeName)
  End Function

  Public Function CreateOrUpdateAttribute(ByVal attributeName As String, ByVal attributeValue As Object) As Boolean
    attributes(attributeName) = attributeValue
    Return True
  End Function

  ''' <summary>Changes an attribute that is present; returns False and adds nothing otherwise.</summary>
  Public Function UpdateAttribute(ByVal attributeName As String, ByVal attributeValue As Object) As Boolean
    If Not attributes.Contains(attributeName) Then Return False
    attributes(attributeName) = attributeValue
    Return True
  End Function

  Public Function RemoveAttribute(ByVal attributeName As String) As Boolean
    If Not attributes.Contains(attributeName) Then Return False
    attributes.Remove(attributeName)
    Return True
  End Function

  Public Function IsPropertyExists(ByVal propertyName As String) As Boolean
    Return PassthroughList.Contains(propertyName)
  End Function

  ''' <summary>The passthrough property, or Nothing when it is absent.</summary>
  Public Function GetProperty(ByVal propertyName As String) As PassthroughValue
    Return CType(PassthroughList(propertyName), PassthroughValue)
  End Function

  Public Function GetPropertyString(ByVal propertyName As String) As String
    Dim prop As PassthroughValue = GetProperty(propertyName)
    If prop Is Nothing Then Return Nothing
    Return prop.Value
  End Function

  ''' <summary>
  ''' Sets the value of the property; with ignoreCase an existing name in other letter case is
  ''' updated under its own name. A new property gets the type InlineHtmlEncoded.
  ''' </summary>
  Public Sub AddOrModifyProperty(ByVal propertyName As String, ByVal propertyValue As String, ByVal ignoreCase As Boolean)
    Dim existingName As String = FindPropertyName(propertyName, ignoreCase)
    If existingName Is Nothing Then
      PassthroughList.Add(propertyName, New PassthroughValue(propertyValue, PassThroughValueType.InlineHtmlEncoded))
    Else
      GetProperty(existingName).Value = propertyValue
    End If
  End Sub

  ''' <summary>Sets the value and the type, given by its name, such as "InlineHtmlEncoded".</summary>
  Public Sub AddOrModifyProperty(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyType As String)
    AddOrModifyProperty(propertyName, propertyValue, CType([Enum].Parse(GetType(PassThroughValueType), propertyType), PassThroughValueType))
  End Sub

  Public Sub AddOrModifyProperty(ByVal propertyName As String, ByVal propertyValue As String, ByVal propertyType As PassThroughValueType)
    PassthroughList(propertyName) = New PassthroughValue(propertyValue, propertyType)
  End Sub

  Public Sub CreateOrUpdatePassthroughAttribute(ByVal propertyName As String, ByVal propertyValue As String)
    AddOrModifyProperty(propertyName, propertyValue, False)
  End Sub

  Public Sub RemoveProperty(ByVal propertyName As String, ByVal ignoreCase As Boolean)
    Dim existingName As String = FindPropertyName(propertyName, ignoreCase)
    If existingName IsNot Nothing Then PassthroughList.Remove(existingName)
  End Sub

  Public Sub ClearProperties()
    PassthroughList.Clear()
  End Sub

  Private Function FindPropertyName(ByVal propertyName As String, ByVal ignoreCase As Boolean) As String
    For Each key As String In PassthroughList.Keys
      If String.Equals(key, propertyName, If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) Then Return key
    Next
    Return Nothing
  End Function

  Public ReadOnly Property Name() As String
    Get
      Return GetAttribute("Name")
    End Get
  End Property

  Public ReadOnly Property Type() As String
    Get
      Return GetAttribute("Type")
    End Get
  End Property

  ''' <summary>The panel this control is inside, or "" for a top-level control.</summary>
  Public ReadOnly Property InsideControl() As String
    Get
      Return GetAttribute("InsideControl", "")
    End Get
  End Property

  ''' <summary>True when the control repeats in its panel's row template.</summary>
  Public ReadOnly Property InsideItemTemplate() As Boolean
    Get
      Return String.Equals(GetAttribute("InsideItemTemplate", "False"), "True", StringComparison.OrdinalIgnoreCase)
    End Get
  End Property

  Public ReadOnly Property IsChartControl() As Boolean
    Get
      Return Type = "Chart"
    End Get
  End Property

End Class

''' <summary>The value of one passthrough property and how it is written to the page.</summary>
Public Class PassthroughValue

  Public Value As String
  Public PassThroughValueType As PassThroughValueType

  Public Sub New(ByVal value As String, ByVal valueType As PassThroughValueType)
    Me.Value = value
    Me.PassThroughValueType = valueType
  End Sub

End Class

End Namespace
