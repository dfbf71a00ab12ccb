''' <summary>
''' Represents one layout cell: a text value, a list of cell attributes and an untyped Tag,
''' serialized through XmlSerializer. Clone and the shared array Clone copy cells deeply, with the
''' attributes copied through AttributeType.Clone. RowSpan and CellSpan read the rowspan and colspan
''' attributes as integers that default to 1. The instance lookups compare names with = or Equals
''' rather than lowercasing them as the AttributeType helpers do.
''' </summary>
<Serializable(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
System.Diagnostics.DebuggerStepThrough()> _
Public Class ColumnControl
    Private valueField As String

    Private cellAttributesField() As AttributeType

    Private _tag As Object

    ''' <summary>
    ''' CellAttributes stays Nothing until it is assigned, which is why the members below check for
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.valueField = ""
    End Sub

    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized as a wrapper element holding one Attribute child element per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=False)> _
    Public Property CellAttributes() As AttributeType()
        Get
            Return Me.cellAttributesField
        End Get
        Set(ByVal value() As AttributeType)
            Me.cellAttributesField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies Value and makes new attribute objects, so the clone's attributes can change without
    ''' affecting the original. Tag is not copied, and a Nothing attribute list becomes an empty
    ''' array.
    ''' </summary>
    Public Function Clone() As ColumnControl
        Dim ret As New ColumnControl
        ret.CellAttributes = AttributeType.Clone(CellAttributes)
        ret.Value = Value
        Return ret
    End Function

    ''' <summary>
    ''' Keeps the input length and leaves Nothing entries as Nothing at the same index; a Nothing or
    ''' empty input yields an empty array.
    ''' </summary>
    Public Shared Function Clone(ByVal colCtrl() As ColumnControl) As ColumnControl()
        If colCtrl Is Nothing OrElse colCtrl.Length = 0 Then
            Return New ArrayList().ToArray(GetType(ColumnControl))
        End If
        Dim i As Integer
        Dim ret(colCtrl.Length - 1) As ColumnControl
        For i = 0 To colCtrl.Length - 1
            If colCtrl(i) IsNot Nothing Then
                ret(i) = colCtrl(i).Clone
            End If
        Next
        Return (ret)
    End Function

    Public Shared Function GetFromString(ByVal str As String) As ColumnControl
        Dim colCtrlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(ColumnControl))
        Dim stream As New System.IO.StringReader(str)
        Dim colCtrl As ColumnControl = colCtrlSerializer.Deserialize(stream)

        stream.Close()

        Return colCtrl
    End Function

    Public Function GetXMLstring() As String
        Dim colCtrlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(ColumnControl))
        Dim stream As New System.IO.StringWriter()
        colCtrlSerializer.Serialize(stream, Me)
        Dim resStr As String = stream.ToString()
        stream.Close()
        Return resStr
    End Function

    ''' <summary>
    ''' Builds a full clone only to return its attribute array, so the result is an independent copy
    ''' and is never Nothing.
    ''' </summary>
    Public Function ClonnedAttributes() As AttributeType()
        Return Clone.CellAttributes
    End Function


    Public Function HasAttribute(ByVal name As String) As Boolean
        If CellAttributes IsNot Nothing Then
            Dim attr As AttributeType
            For Each attr In CellAttributes
                If attr.Name = name Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the first match's value as stored, so the result can be Nothing, unlike
    ''' AttributeType.GetAttributeValue, which maps that case to an empty string.
    ''' </summary>
    Public Function GetAttributeValue(ByVal attributeName As String) As String
        If CellAttributes IsNot Nothing Then
            Dim attr As AttributeType
            For Each attr In CellAttributes
                If attr.Name = attributeName Then
                    Return attr.AttributeValue
                End If
            Next
        End If

        Return ""
    End Function

    ''' <summary>
    ''' A missing or non-integer rowspan gives 1; for example, rowspan "3" gives 3.
    ''' </summary>
    Public ReadOnly Property RowSpan() As Integer
        Get
            Return AttributeType.GetAttributeIntValue(CellAttributes, "rowspan", 1)
        End Get
    End Property

    Public ReadOnly Property CellSpan() As Integer
        Get
            Return AttributeType.GetAttributeIntValue(CellAttributes, "colspan", 1)
        End Get
    End Property


    ''' <summary>
    ''' Always appends without checking for an existing name, so duplicates are possible, and the
    ''' lookups then see only the first one.
    ''' </summary>
    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim attr As New AttributeType()

        attr.Name = attributeName
        attr.AttributeValue = attributeValue

        Dim attrlist As New ArrayList()
        If (CellAttributes IsNot Nothing) Then
            attrlist.AddRange(CellAttributes)
        End If
        attrlist.Add(attr)
        CellAttributes = attrlist.ToArray(GetType(AttributeType))
    End Sub

    ''' <summary>
    ''' Changes the value of every existing entry whose name is equal under String.Equals; when no
    ''' entry matches, nothing is added.
    ''' </summary>
    Public Sub UpdateAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        If CellAttributes IsNot Nothing Then
            If CellAttributes.Length > 0 Then
                Dim attr As AttributeType
                For Each attr In CellAttributes
                    If attr.Name.Equals(attributeName) Then
                        attr.AttributeValue = attributeValue
                    End If
                Next
            End If
        End If
    End Sub

    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal Value As Object)
            _tag = Value
        End Set
    End Property
End Class
