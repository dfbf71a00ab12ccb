''' <summary>
''' Represents one layout row: its cells, its row attributes, a RowSectionType and a name, all
''' serialized with XmlSerializer. Clone copies the row together with its cells (through
''' ColumnControl.Clone) and its attributes (through AttributeType.Clone), so edits to the copy
''' don't reach the source. GetXMLstring and GetFromString round-trip a row through XML text.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class RowControl
    Private cellField() As ColumnControl

    Private rowAttributesField() As AttributeType

    Private typeField As RowSectionType

    Private nameField As String


    ''' <summary>
    ''' Cell and RowAttributes stay Nothing until assigned. Type starts at Others and Name starts
    ''' empty, matching their DefaultValue attributes, so XmlSerializer omits them at those values.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.typeField = RowSectionType.Others
        Me.nameField = ""
    End Sub

    ''' <summary>
    ''' XmlElement makes each cell a repeated Cell element directly inside the row, with no wrapper,
    ''' unlike RowAttributes, which is wrapped with Attribute items.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Cell")> _
    Public Property Cell() As ColumnControl()
        Get
            Return Me.cellField
        End Get
        Set(ByVal value() As ColumnControl)
            Me.cellField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=False)> _
    Public Property RowAttributes() As AttributeType()
        Get
            Return Me.rowAttributesField
        End Get
        Set(ByVal value() As AttributeType)
            Me.rowAttributesField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as an XML attribute on the row element rather than as a child element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute(RowSectionType.Others)> _
    Public Property Type() As RowSectionType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As RowSectionType)
            Me.typeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute("")> _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing Cell or RowAttributes arrays become empty arrays in the copy.
    ''' </summary>
    Public Function Clone() As RowControl
        Dim ret As New RowControl
        ret.RowAttributes = AttributeType.Clone(RowAttributes)
        ret.Cell = ColumnControl.Clone(Cell)
        ret.Type = Type
        ret.Name = Name
        Return ret
    End Function

    ''' <summary>
    ''' Keeps the length and positions: Nothing entries stay Nothing, and a Nothing or empty input
    ''' gives an empty array.
    ''' </summary>
    Public Shared Function Clone(ByVal rowCtrl() As RowControl) As RowControl()
        If rowCtrl Is Nothing OrElse rowCtrl.Length = 0 Then
            Return New ArrayList().ToArray(GetType(RowControl))
        End If
        Dim i As Integer
        Dim ret(rowCtrl.Length - 1) As RowControl
        For i = 0 To ret.Length - 1
            If rowCtrl(i) IsNot Nothing Then
                ret(i) = rowCtrl(i).Clone
            End If
        Next
        Return (ret)
    End Function

    Public Shared Function GetFromString(ByVal str As String) As RowControl
        Dim rowCtrlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(RowControl))
        Dim stream As New System.IO.StringReader(str)
        Dim rowCtrl As RowControl = rowCtrlSerializer.Deserialize(stream)

        stream.Close()

        Return rowCtrl
    End Function

    Public Function GetXMLstring() As String
        Dim rowCtrlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(RowControl))
        Dim stream As New System.IO.StringWriter()
        rowCtrlSerializer.Serialize(stream, Me)
        Dim resStr As String = stream.ToString()
        stream.Close()
        Return resStr
    End Function

    ''' <summary>
    ''' Clones the whole row, cells included, just to return a copy of the row attributes, which is
    ''' never Nothing.
    ''' </summary>
    Public Function ClonnedAttributes() As AttributeType()
        Return Clone.RowAttributes
    End Function

    ''' <summary>
    ''' Matches names with =, not the lowercased comparison that AttributeType.HasAttribute uses.
    ''' </summary>
    Public Function HasAttribute(ByVal name As String) As Boolean
        If RowAttributes IsNot Nothing Then
            Dim attr As AttributeType
            For Each attr In RowAttributes
                If attr.Name = name Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Appends without a duplicate check and assigns a new array, so a caller holding the old
    ''' RowAttributes array does not see the addition.
    ''' </summary>
    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim attr As New AttributeType()

        attr.Name = attributeName
        attr.AttributeValue = attributeValue

        Dim attrlist As New ArrayList()
        If (RowAttributes IsNot Nothing) Then
            attrlist.AddRange(RowAttributes)
        End If
        attrlist.Add(attr)
        RowAttributes = attrlist.ToArray(GetType(AttributeType))
    End Sub
End Class
