''' <summary>
''' Holds one name/value pair, plus shared helpers that treat an AttributeType array as an attribute
''' list: deep cloning, lookup, add-or-update, removal by name, and XML round-tripping through
''' XmlSerializer via GetXMLstring and GetFromString. Most helpers match names case-insensitively by
''' lowercasing both sides, but GetAttributeIntValue compares with plain =. AddOrUpdateAttribute and
''' RemoveAttribute return the resulting array and also write it back through their ByRef parameter.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AttributeType
    Private nameField As String

    Private attributeValueField As String

    Public Sub New()
        MyBase.New()

        Me.nameField = ""
        Me.attributeValueField = ""
    End Sub

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property AttributeValue() As String
        Get
            Return Me.attributeValueField
        End Get
        Set(ByVal value As String)
            Me.attributeValueField = value
        End Set
    End Property

    ''' <summary>
    ''' Does not chain to the parameterless constructor, so a Nothing argument leaves that field
    ''' Nothing instead of empty.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal value As String)
        Me.Name = name
        Me.AttributeValue = value
    End Sub

    ''' <summary>
    ''' Makes a deep copy: each element becomes a new AttributeType with the same name and value.
    ''' Nothing or an empty array yields a new empty array, not Nothing, and every element of a
    ''' non-empty input must be non-null.
    ''' </summary>
    Public Shared Function Clone(ByVal attributes() As AttributeType) As AttributeType()
        If attributes Is Nothing OrElse attributes.Length = 0 Then
            Return New ArrayList().ToArray(GetType(AttributeType))
        End If
        Dim i As Integer
        Dim ret(attributes.Length - 1) As AttributeType
        For i = 0 To ret.Length - 1
            ret(i) = New AttributeType
            ret(i).Name = attributes(i).Name
            ret(i).AttributeValue = attributes(i).AttributeValue
        Next
        Return (ret)
    End Function

    Public Shared Function GetFromString(ByVal str As String) As AttributeType
        Dim attributeSerializer As New System.Xml.Serialization.XmlSerializer(GetType(AttributeType))
        Dim stream As New System.IO.StringReader(str)
        Dim attribute As AttributeType = attributeSerializer.Deserialize(stream)

        stream.Close()

        Return attribute
    End Function

    Public Function GetXMLstring() As String
        Dim attributeSerializer As New System.Xml.Serialization.XmlSerializer(GetType(AttributeType))
        Dim stream As New System.IO.StringWriter()
        attributeSerializer.Serialize(stream, Me)
        Dim resStr As String = stream.ToString()
        stream.Close()
        Return resStr
    End Function

    ''' <summary>
    ''' When the name matches case-insensitively, every matching entry takes the new name casing and
    ''' value, and the same array instance is returned; otherwise a new array with the pair appended
    ''' replaces attributes. Example: {("Class","a")} with ("class","b") becomes {("class","b")},
    ''' while ("id","x") grows it to two entries. Nothing input produces a one-element array.
    ''' </summary>
    Public Shared Function AddOrUpdateAttribute(ByRef attributes() As AttributeType, _
                                                ByVal name As String, ByVal value As String) As AttributeType()
        Dim newAttribute As New AttributeType()

        newAttribute.Name = name
        newAttribute.AttributeValue = value

        If HasAttribute(attributes, name) Then
            ' update the value
            Dim attr As AttributeType
            For Each attr In attributes
                If attr.Name.ToLower = name.ToLower Then
                    attr.Name = name
                    attr.AttributeValue = value
                End If
            Next
            Return attributes
        End If

        ' Copying into an ArrayList produces a longer array without resizing the caller's
        ' original.
        Dim attrlist As New ArrayList()
        If (attributes IsNot Nothing) Then
            attrlist.AddRange(attributes)
        End If
        attrlist.Add(newAttribute)
        attributes = attrlist.ToArray(GetType(AttributeType))
        Return attributes
    End Function

    ''' <summary>
    ''' Removes every case-insensitive match and always replaces attributes with a new array, even
    ''' when nothing matched; the surviving entries are the same objects, not copies. Nothing input
    ''' returns Nothing and leaves attributes as it is.
    ''' </summary>
    Public Shared Function RemoveAttribute(ByRef attributes() As AttributeType, _
                                                ByVal name As String) As AttributeType()
        If attributes Is Nothing Then
            Return Nothing
        End If

        Dim newList As New ArrayList()
        Dim attr As AttributeType
        For Each attr In attributes
            If attr.Name.ToLower <> name.ToLower Then
                newList.Add(attr)
            End If
        Next
        attributes = newList.ToArray(GetType(AttributeType))
        Return attributes
    End Function

    Public Shared Function HasAttribute(ByVal attributes() As AttributeType, ByVal name As String) As Boolean
        If attributes Is Nothing Then
            Return False
        End If

        Dim attr As AttributeType
        For Each attr In attributes
            If attr.Name.ToLower = name.ToLower Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' The first case-insensitive match wins; a missing name, a Nothing array and a Nothing value
    ''' all give an empty string, so callers cannot tell absent from empty.
    ''' </summary>
    Public Shared Function GetAttributeValue(ByVal attributes() As AttributeType, ByVal name As String) As String
        If attributes Is Nothing Then
            Return ""
        End If

        Dim attr As AttributeType
        For Each attr In attributes
            If attr.Name.ToLower = name.ToLower Then
                If attr.AttributeValue Is Nothing Then
                    Return ""
                End If
                Return attr.AttributeValue
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' The first match is parsed with Convert.ToInt32: "3" gives 3, while "abc", "" or a number too
    ''' large for Integer throws and yields defaultValue; a Nothing value converts to 0, not the
    ''' default. A missing name or a Nothing array returns defaultValue.
    ''' </summary>
    Public Shared Function GetAttributeIntValue(ByVal attributes() As AttributeType, ByVal name As String, ByVal defaultValue As Integer) As Integer
        If attributes Is Nothing Then
            Return defaultValue
        End If

        Dim attr As AttributeType
        For Each attr In attributes
            If attr.Name = name Then
                Dim ret As Integer
                Try
                    ret = Convert.ToInt32(attr.AttributeValue)
                Catch ex As Exception
                    ret = defaultValue
                End Try
                Return ret
            End If
        Next

        Return defaultValue
    End Function
End Class
