' Defines the classes that XmlSerializer maps to and from component definition XML in one fixed
' XML namespace. ComponentDefinition is the root element and SelfType describes the component
' itself; the remaining classes describe event bindings, name/value pairs, select and order-by
' entries, where clauses, joins and filters. Every class only holds state: private fields behind
' plain get/set properties, with no validation or logic. Field initializers give the values a new
' or deserialized object starts with, and DefaultValue attributes let the serializer omit a
' property whose value equals that default. Arrays become repeated child elements, either inside a
' wrapper element or flat, as XmlArrayItem and XmlElement decide.
Imports System
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Cdf.Generated

''' <summary>
''' XmlRoot with IsNullable False means a Nothing root is not written as an xsi:nil element, and the
''' anonymous type means the schema declares the root's content inline rather than as a named type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.galvavik.com/designer"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.galvavik.com/designer", IsNullable:=false)>  _
Public Class ComponentDefinition
    
    ''' <summary>
    ''' Starts as a fixed tool name and has no DefaultValue attribute, so every serialized
    ''' definition writes a Generator element unless the property is set to Nothing; reading a file
    ''' that lacks the element keeps this starting value.
    ''' </summary>
    Private generatorField As String = "GalvaVik Designer"
    
    Private versionField As String
    
    ''' <summary>
    ''' Self, ComposedOf and the two definition strings start as Nothing and are left out when
    ''' written, so code reading a deserialized object must check each for Nothing before use.
    ''' </summary>
    Private selfField As SelfType
    
    Private composedOfField() As ContainedComponentType
    
    Private layoutDefinitionField As String
    
    Private pageDefinitionField As String
    
    Public Property Generator() As String
        Get
            Return Me.generatorField
        End Get
        Set(ByVal value As String)
            Me.generatorField = value
        End Set
    End Property
    
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set(ByVal value As String)
            Me.versionField = value
        End Set
    End Property
    
    Public Property Self() As SelfType
        Get
            Return Me.selfField
        End Get
        Set(ByVal value As SelfType)
            Me.selfField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as a ComposedOf wrapper holding one ContainedComponent element per item; IsNullable
    ''' False makes a Nothing item be skipped rather than written as nil. A Nothing array writes no
    ''' wrapper and an empty array writes an empty one, and these read back as Nothing and as a
    ''' zero-length array respectively.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("ContainedComponent", IsNullable:=false)>  _
    Public Property ComposedOf() As ContainedComponentType()
        Get
            Return Me.composedOfField
        End Get
        Set(ByVal value() As ContainedComponentType)
            Me.composedOfField = value
        End Set
    End Property
    
    ''' <summary>
    ''' LayoutDefinition and PageDefinition are kept as opaque text; this class neither parses them
    ''' nor checks that they name anything.
    ''' </summary>
    Public Property LayoutDefinition() As String
        Get
            Return Me.layoutDefinitionField
        End Get
        Set(ByVal value As String)
            Me.layoutDefinitionField = value
        End Set
    End Property
    
    Public Property PageDefinition() As String
        Get
            Return Me.pageDefinitionField
        End Get
        Set(ByVal value As String)
            Me.pageDefinitionField = value
        End Set
    End Property
End Class

'<xsd:complexType name="EventBindingType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class EventBindingType
    
    ''' <summary>
    ''' One producer/consumer pair, written as an Event element inside SelfType.EventBindings; both
    ''' names are plain strings and nothing here checks that they refer to existing components.
    ''' </summary>
    Private producerField As String
    
    Private consumerField As String
    
    Public Property Producer() As String
        Get
            Return Me.producerField
        End Get
        Set(ByVal value As String)
            Me.producerField = value
        End Set
    End Property
    
    Public Property Consumer() As String
        Get
            Return Me.consumerField
        End Get
        Set(ByVal value As String)
            Me.consumerField = value
        End Set
    End Property
End Class

'<xsd:complexType name="RecordInfoNVType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class RecordInfoNVType
    
    ''' <summary>
    ''' A name/value string pair; both parts start as Nothing and are left out of the XML until set.
    ''' </summary>
    Private nameField As String
    
    Private valueField As String
    
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property
    
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class

'<xsd:complexType name="SelfType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class SelfType
    
    ''' <summary>
    ''' Most members are strings with no initializer, so they start as Nothing, are omitted when
    ''' written, and stay Nothing when a file lacks the element.
    ''' </summary>
    Private nameField As String
    
    Private typeField As ComponentType
    
    Private subTypeField As ComponentSubType
    
    Private menuTypeField As String
    
    Private menuOrientationField As String
    
    Private masterLayoutField As String
    
    Private topMasterLayoutField As String
    
    Private generateDirectoryField As String
    
    Private layoutField As String
    
    Private displayNameField As String
    
    Private descriptionField As String
    
    Private menuFileToHiliteField As String
    
    Private menuHiliteItemField As String
    
    ''' <summary>
    ''' Starts False and carries DefaultValue(False), so the ReadOnly element is written only when
    ''' True and a file without it reads back as False.
    ''' </summary>
    Private readOnlyField As Boolean = false
    
    ''' <summary>
    ''' Held as text rather than a Boolean, so whatever the file contains is kept without conversion
    ''' and callers decide how to read it.
    ''' </summary>
    Private loginRequiredField As String
    
    ''' <summary>
    ''' Stored and returned as given; nothing in this class computes or verifies it against the
    ''' other members.
    ''' </summary>
    Private checkSumField As String
    
    Private eventBindingsField() As EventBindingType
    
    ''' <summary>
    ''' The four GenClass strings hold text verbatim; on writing, markup characters such as &lt; and
    ''' &amp; are escaped by the XML writer, so they need no escaping by callers.
    ''' </summary>
    Private genClassInterfacesField As String
    
    Private genClassConstructorCodeField As String
    
    Private genClassCustomCodeField As String
    
    Private genClassCustomCodeInSec1Field As String
    
    ''' <summary>
    ''' Paired with DefaultValue("Large") on DeviceSize: the element is written only for other
    ''' sizes, e.g. "Small", and a file without it reads back as "Large"; setting Nothing also omits
    ''' it, so it then reads back as "Large" rather than Nothing.
    ''' </summary>
    Private deviceSizeField As String = "Large"
    
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property
    
    Public Property Type() As ComponentType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As ComponentType)
            Me.typeField = value
        End Set
    End Property
    
    Public Property SubType() As ComponentSubType
        Get
            Return Me.subTypeField
        End Get
        Set(ByVal value As ComponentSubType)
            Me.subTypeField = value
        End Set
    End Property
    
    Public Property MenuType() As String
        Get
            Return Me.menuTypeField
        End Get
        Set(ByVal value As String)
            Me.menuTypeField = value
        End Set
    End Property
    
    Public Property MenuOrientation() As String
        Get
            Return Me.menuOrientationField
        End Get
        Set(ByVal value As String)
            Me.menuOrientationField = value
        End Set
    End Property
    
    Public Property MasterLayout() As String
        Get
            Return Me.masterLayoutField
        End Get
        Set(ByVal value As String)
            Me.masterLayoutField = value
        End Set
    End Property
    
    Public Property TopMasterLayout() As String
        Get
            Return Me.topMasterLayoutField
        End Get
        Set(ByVal value As String)
            Me.topMasterLayoutField = value
        End Set
    End Property
    
    Public Property GenerateDirectory() As String
        Get
            Return Me.generateDirectoryField
        End Get
        Set(ByVal value As String)
            Me.generateDirectoryField = value
        End Set
    End Property
    
    Public Property Layout() As String
        Get
            Return Me.layoutField
        End Get
        Set(ByVal value As String)
            Me.layoutField = value
        End Set
    End Property
    
    Public Property DisplayName() As String
        Get
            Return Me.displayNameField
        End Get
        Set(ByVal value As String)
            Me.displayNameField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property MenuFileToHilite() As String
        Get
            Return Me.menuFileToHiliteField
        End Get
        Set(ByVal value As String)
            Me.menuFileToHiliteField = value
        End Set
    End Property
    
    Public Property MenuHiliteItem() As String
        Get
            Return Me.menuHiliteItemField
        End Get
        Set(ByVal value As String)
            Me.menuHiliteItemField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Brackets let the reserved word serve as the property name; the XML element is still named
    ''' ReadOnly.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(false)>  _
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me.readOnlyField
        End Get
        Set(ByVal value As Boolean)
            Me.readOnlyField = value
        End Set
    End Property
    
    Public Property LoginRequired() As String
        Get
            Return Me.loginRequiredField
        End Get
        Set(ByVal value As String)
            Me.loginRequiredField = value
        End Set
    End Property
    
    Public Property CheckSum() As String
        Get
            Return Me.checkSumField
        End Get
        Set(ByVal value As String)
            Me.checkSumField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as an EventBindings wrapper with one Event child per binding; Nothing items are
    ''' skipped and a Nothing array omits the wrapper entirely.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Event", IsNullable:=false)>  _
    Public Property EventBindings() As EventBindingType()
        Get
            Return Me.eventBindingsField
        End Get
        Set(ByVal value() As EventBindingType)
            Me.eventBindingsField = value
        End Set
    End Property
    
    Public Property GenClassInterfaces() As String
        Get
            Return Me.genClassInterfacesField
        End Get
        Set(ByVal value As String)
            Me.genClassInterfacesField = value
        End Set
    End Property
    
    Public Property GenClassConstructorCode() As String
        Get
            Return Me.genClassConstructorCodeField
        End Get
        Set(ByVal value As String)
            Me.genClassConstructorCodeField = value
        End Set
    End Property
    
    Public Property GenClassCustomCode() As String
        Get
            Return Me.genClassCustomCodeField
        End Get
        Set(ByVal value As String)
            Me.genClassCustomCodeField = value
        End Set
    End Property
    
    Public Property GenClassCustomCodeInSec1() As String
        Get
            Return Me.genClassCustomCodeInSec1Field
        End Get
        Set(ByVal value As String)
            Me.genClassCustomCodeInSec1Field = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute("Large")>  _
    Public Property DeviceSize() As String
        Get
            Return Me.deviceSizeField
        End Get
        Set(ByVal value As String)
            Me.deviceSizeField = value
        End Set
    End Property
End Class

'<xsd:complexType name="ClusterType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class ClusterType
    
    ''' <summary>
    ''' Holds table, field and alias names plus interval settings, all as unparsed strings.
    ''' </summary>
    Private tableField As String
    
    Private fieldField As String
    
    Private selectAsField As String
    
    ''' <summary>
    ''' TableAlias and FirstStartDate start as "" and carry DefaultValue(""), so an empty value is
    ''' not written and a missing element reads back as "" rather than Nothing; Table, Field,
    ''' SelectAs, Interval and PeriodsShown start as Nothing.
    ''' </summary>
    Private tableAliasField As String = ""
    
    Private intervalField As String
    
    Private periodsShownField As String
    
    Private firstStartDateField As String = ""
    
    Public Property Table() As String
        Get
            Return Me.tableField
        End Get
        Set(ByVal value As String)
            Me.tableField = value
        End Set
    End Property
    
    Public Property Field() As String
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As String)
            Me.fieldField = value
        End Set
    End Property
    
    Public Property SelectAs() As String
        Get
            Return Me.selectAsField
        End Get
        Set(ByVal value As String)
            Me.selectAsField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property TableAlias() As String
        Get
            Return Me.tableAliasField
        End Get
        Set(ByVal value As String)
            Me.tableAliasField = value
        End Set
    End Property
    
    Public Property Interval() As String
        Get
            Return Me.intervalField
        End Get
        Set(ByVal value As String)
            Me.intervalField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Held as a string, so the setter accepts any text and no range check happens here; DataType
    ''' tells XmlSerializer to treat the text, e.g. "12", as an xsd nonNegativeInteger.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property PeriodsShown() As String
        Get
            Return Me.periodsShownField
        End Get
        Set(ByVal value As String)
            Me.periodsShownField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property FirstStartDate() As String
        Get
            Return Me.firstStartDateField
        End Get
        Set(ByVal value As String)
            Me.firstStartDateField = value
        End Set
    End Property
End Class

'<xsd:complexType name="OrderByType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class OrderByType
    
    ''' <summary>
    ''' Position, ColumnName and Direction are strings with no initializer, so a missing element
    ''' leaves Nothing and the setters accept any text.
    ''' </summary>
    Private positionField As String
    
    Private columnNameField As String
    
    Private directionField As String
    
    ''' <summary>
    ''' Same string-typed nonNegativeInteger pattern as PeriodsShown: the value keeps its text form,
    ''' e.g. "1", and is not converted to a number here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property Position() As String
        Get
            Return Me.positionField
        End Get
        Set(ByVal value As String)
            Me.positionField = value
        End Set
    End Property
    
    Public Property ColumnName() As String
        Get
            Return Me.columnNameField
        End Get
        Set(ByVal value As String)
            Me.columnNameField = value
        End Set
    End Property
    
    Public Property Direction() As String
        Get
            Return Me.directionField
        End Get
        Set(ByVal value As String)
            Me.directionField = value
        End Set
    End Property
End Class

'<xsd:complexType name="SelectType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class SelectType
    
    Private positionField As String
    
    Private tableField As String
    
    Private tableAliasField As String = ""
    
    Private fieldField As String
    
    Private selectAsField As String
    
    ''' <summary>
    ''' SQLOperation starts at SQLOperationType.None and SetDistinct at False, but neither has a
    ''' DefaultValue attribute, so both are written even when unchanged, while TableAlias is skipped
    ''' when it is "".
    ''' </summary>
    Private sQLOperationField As SQLOperationType = SQLOperationType.None
    
    Private setDistinctField As Boolean = false
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property Position() As String
        Get
            Return Me.positionField
        End Get
        Set(ByVal value As String)
            Me.positionField = value
        End Set
    End Property
    
    Public Property Table() As String
        Get
            Return Me.tableField
        End Get
        Set(ByVal value As String)
            Me.tableField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property TableAlias() As String
        Get
            Return Me.tableAliasField
        End Get
        Set(ByVal value As String)
            Me.tableAliasField = value
        End Set
    End Property
    
    Public Property Field() As String
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As String)
            Me.fieldField = value
        End Set
    End Property
    
    Public Property SelectAs() As String
        Get
            Return Me.selectAsField
        End Get
        Set(ByVal value As String)
            Me.selectAsField = value
        End Set
    End Property
    
    Public Property SQLOperation() As SQLOperationType
        Get
            Return Me.sQLOperationField
        End Get
        Set(ByVal value As SQLOperationType)
            Me.sQLOperationField = value
        End Set
    End Property
    
    Public Property SetDistinct() As Boolean
        Get
            Return Me.setDistinctField
        End Get
        Set(ByVal value As Boolean)
            Me.setDistinctField = value
        End Set
    End Property
End Class

'<xsd:complexType name="QueryContentType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class QueryContentType
    
    ''' <summary>
    ''' Type starts at QueryContentTypeType.Unknown and Prefix and Suffix at "", none with a
    ''' DefaultValue attribute, so a freshly built object still writes a Type element and empty
    ''' Prefix and Suffix elements; a file that omits them reads back with these same starting
    ''' values.
    ''' </summary>
    Private typeField As QueryContentTypeType = QueryContentTypeType.Unknown
    
    Private prefixField As String = ""
    
    Private suffixField As String = ""
    
    Public Property Type() As QueryContentTypeType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As QueryContentTypeType)
            Me.typeField = value
        End Set
    End Property
    
    Public Property Prefix() As String
        Get
            Return Me.prefixField
        End Get
        Set(ByVal value As String)
            Me.prefixField = value
        End Set
    End Property
    
    Public Property Suffix() As String
        Get
            Return Me.suffixField
        End Get
        Set(ByVal value As String)
            Me.suffixField = value
        End Set
    End Property
End Class

'<xsd:complexType name="QueryType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class QueryType
    
    ''' <summary>
    ''' Both sides start as Nothing and are omitted until set; ForeignKeyName starts as "" and,
    ''' lacking a DefaultValue attribute, is written as an empty element.
    ''' </summary>
    Private leftQueryContentField As QueryContentType
    
    Private rightQueryContentField As QueryContentType
    
    Private foreignKeyNameField As String = ""
    
    Public Property LeftQueryContent() As QueryContentType
        Get
            Return Me.leftQueryContentField
        End Get
        Set(ByVal value As QueryContentType)
            Me.leftQueryContentField = value
        End Set
    End Property
    
    Public Property RightQueryContent() As QueryContentType
        Get
            Return Me.rightQueryContentField
        End Get
        Set(ByVal value As QueryContentType)
            Me.rightQueryContentField = value
        End Set
    End Property
    
    Public Property ForeignKeyName() As String
        Get
            Return Me.foreignKeyNameField
        End Get
        Set(ByVal value As String)
            Me.foreignKeyNameField = value
        End Set
    End Property
End Class

'<xsd:complexType name="PassThroughNVType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class PassThroughNVType
    
    Private nameField As String
    
    Private valueField As String
    
    ''' <summary>
    ''' The field initializer and the DefaultValue attribute on Type agree on InlineHtmlEncoded, so
    ''' only other kinds are written and a missing Type element reads back as InlineHtmlEncoded.
    ''' </summary>
    Private typeField As PassThroughValueType = PassThroughValueType.InlineHtmlEncoded
    
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property
    
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute(PassThroughValueType.InlineHtmlEncoded)>  _
    Public Property Type() As PassThroughValueType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As PassThroughValueType)
            Me.typeField = value
        End Set
    End Property
End Class

'<xsd:complexType name="AliasType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class AliasType
    
    ''' <summary>
    ''' Maps an alias to a table name; both start as Nothing, and nothing here checks that an alias
    ''' is unique or that the table exists.
    ''' </summary>
    Private aliasNameField As String
    
    Private tableNameField As String
    
    Public Property AliasName() As String
        Get
            Return Me.aliasNameField
        End Get
        Set(ByVal value As String)
            Me.aliasNameField = value
        End Set
    End Property
    
    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property
End Class

'<xsd:complexType name="OperandType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class OperandType
    
    ''' <summary>
    ''' Type has no initializer, so it starts at the default value of OperandValueType until set or
    ''' read from a file.
    ''' </summary>
    Private typeField As OperandValueType
    
    Private valueField As String
    
    Public Property Type() As OperandValueType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As OperandValueType)
            Me.typeField = value
        End Set
    End Property
    
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class

'<xsd:complexType name="WhereClauseType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class WhereClauseType
    
    ''' <summary>
    ''' Unlike TableAlias in ClusterType, SelectType and JoinContentType, TableAlias here has no ""
    ''' default, so it starts as Nothing and is omitted until set.
    ''' </summary>
    Private positionField As String
    
    Private tableAliasField As String
    
    Private fieldField As String
    
    ''' <summary>
    ''' [Operator] in brackets serves the same purpose as [ReadOnly]; the XML element is still named
    ''' Operator.
    ''' </summary>
    Private operatorField As QueryOperatorType
    
    Private operandField As OperandType
    
    Private foreignKeyField As String
    
    ''' <summary>
    ''' CompareDFKA and IgnoreBlankString start at Default and No and carry matching DefaultValue
    ''' attributes, so each is written only when changed and a missing element reads back as those
    ''' values.
    ''' </summary>
    Private compareDFKAField As CompareDFKAType = CompareDFKAType.Default
    
    Private ignoreBlankStringField As IgnoreBlankStringType = IgnoreBlankStringType.No
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property Position() As String
        Get
            Return Me.positionField
        End Get
        Set(ByVal value As String)
            Me.positionField = value
        End Set
    End Property
    
    Public Property TableAlias() As String
        Get
            Return Me.tableAliasField
        End Get
        Set(ByVal value As String)
            Me.tableAliasField = value
        End Set
    End Property
    
    Public Property Field() As String
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As String)
            Me.fieldField = value
        End Set
    End Property
    
    Public Property [Operator]() As QueryOperatorType
        Get
            Return Me.operatorField
        End Get
        Set(ByVal value As QueryOperatorType)
            Me.operatorField = value
        End Set
    End Property
    
    Public Property Operand() As OperandType
        Get
            Return Me.operandField
        End Get
        Set(ByVal value As OperandType)
            Me.operandField = value
        End Set
    End Property
    
    Public Property ForeignKey() As String
        Get
            Return Me.foreignKeyField
        End Get
        Set(ByVal value As String)
            Me.foreignKeyField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute(CompareDFKAType.Default)>  _
    Public Property CompareDFKA() As CompareDFKAType
        Get
            Return Me.compareDFKAField
        End Get
        Set(ByVal value As CompareDFKAType)
            Me.compareDFKAField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute(IgnoreBlankStringType.No)>  _
    Public Property IgnoreBlankString() As IgnoreBlankStringType
        Get
            Return Me.ignoreBlankStringField
        End Get
        Set(ByVal value As IgnoreBlankStringType)
            Me.ignoreBlankStringField = value
        End Set
    End Property
End Class

'<xsd:complexType name="JoinsListType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class JoinsListType
    
    ''' <summary>
    ''' XmlElement("Join") makes the array flat: each item becomes a Join element directly inside
    ''' this type's element, with no wrapper, unlike ComposedOf and EventBindings.
    ''' </summary>
    Private joinField() As JoinType
    
    ''' <summary>
    ''' TableToJoin and TableToJoinAlias are independent of JoinType.TableToJoin on the items;
    ''' nothing here keeps the list's table and its joins consistent.
    ''' </summary>
    Private tableToJoinField As String
    
    Private tableToJoinAliasField As String
    
    <System.Xml.Serialization.XmlElementAttribute("Join")>  _
    Public Property Join() As JoinType()
        Get
            Return Me.joinField
        End Get
        Set(ByVal value() As JoinType)
            Me.joinField = value
        End Set
    End Property
    
    Public Property TableToJoin() As String
        Get
            Return Me.tableToJoinField
        End Get
        Set(ByVal value As String)
            Me.tableToJoinField = value
        End Set
    End Property
    
    Public Property TableToJoinAlias() As String
        Get
            Return Me.tableToJoinAliasField
        End Get
        Set(ByVal value As String)
            Me.tableToJoinAliasField = value
        End Set
    End Property
End Class

'<xsd:complexType name="JoinType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class JoinType
    
    ''' <summary>
    ''' Position is string-typed nonNegativeInteger text like the other Position members; the table
    ''' name and both JoinContentType ends start as Nothing and are omitted until set.
    ''' </summary>
    Private positionField As String
    
    Private tableToJoinField As String
    
    Private leftJoinContentField As JoinContentType
    
    Private rightJoinContentField As JoinContentType
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
    Public Property Position() As String
        Get
            Return Me.positionField
        End Get
        Set(ByVal value As String)
            Me.positionField = value
        End Set
    End Property
    
    Public Property TableToJoin() As String
        Get
            Return Me.tableToJoinField
        End Get
        Set(ByVal value As String)
            Me.tableToJoinField = value
        End Set
    End Property
    
    Public Property LeftJoinContent() As JoinContentType
        Get
            Return Me.leftJoinContentField
        End Get
        Set(ByVal value As JoinContentType)
            Me.leftJoinContentField = value
        End Set
    End Property
    
    Public Property RightJoinContent() As JoinContentType
        Get
            Return Me.rightJoinContentField
        End Get
        Set(ByVal value As JoinContentType)
            Me.rightJoinContentField = value
        End Set
    End Property
End Class

'<xsd:complexType name="JoinContentType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class JoinContentType
    
    Private tableField As String
    
    ''' <summary>
    ''' TableAlias starts as "" with a matching DefaultValue, so an empty alias is not written,
    ''' while Table and Field start as Nothing.
    ''' </summary>
    Private tableAliasField As String = ""
    
    Private fieldField As String
    
    Public Property Table() As String
        Get
            Return Me.tableField
        End Get
        Set(ByVal value As String)
            Me.tableField = value
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute("")>  _
    Public Property TableAlias() As String
        Get
            Return Me.tableAliasField
        End Get
        Set(ByVal value As String)
            Me.tableAliasField = value
        End Set
    End Property
    
    Public Property Field() As String
        Get
            Return Me.fieldField
        End Get
        Set(ByVal value As String)
            Me.fieldField = value
        End Set
    End Property
End Class

'<xsd:complexType name="ControlToFilterType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class ControlToFilterType
    
    ''' <summary>
    ''' JoinList is flat like JoinsListType.Join: each JoinsListType becomes a JoinList element
    ''' directly under this type's element, with no wrapper.
    ''' </summary>
    Private joinListField() As JoinsListType
    
    ''' <summary>
    ''' Starts False but has no DefaultValue attribute, so an Active element is written even when
    ''' False; ControlName starts as Nothing and is omitted until set.
    ''' </summary>
    Private activeField As Boolean = false
    
    Private controlNameField As String
    
    <System.Xml.Serialization.XmlElementAttribute("JoinList")>  _
    Public Property JoinList() As JoinsListType()
        Get
            Return Me.joinListField
        End Get
        Set(ByVal value() As JoinsListType)
            Me.joinListField = value
        End Set
    End Property
    
    Public Property Active() As Boolean
        Get
            Return Me.activeField
        End Get
        Set(ByVal value As Boolean)
            Me.activeField = value
        End Set
    End Property
    
    Public Property ControlName() As String
        Get
            Return Me.controlNameField
        End Get
        Set(ByVal value As String)
            Me.controlNameField = value
        End Set
    End Property
End Class
End Namespace
