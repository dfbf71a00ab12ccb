Imports System
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Cdf.Generated

'<xsd:complexType name="ContainedComponentType">
''' <summary>
''' One compositor of a component definition: its name, its other attributes, its enumeration
''' items, its passthroughs, its event bindings and its where clauses. Arrays that are Nothing
''' leave their wrapper out.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Class ContainedComponentType
    
    ''' <summary>
    ''' Written as the Name child element of the compositor.
    ''' </summary>
    Private nameField As String
    
    ''' <summary>
    ''' Nothing leaves out the Attributes wrapper, and the routines never store an empty array here.
    ''' </summary>
    Private attributesField() As RecordInfoNVType
    
    Private specifiedItemsField() As String
    
    Private passThroughsField() As PassThroughNVType
    
    Private eventBindingsField() As EventBindingType
    
    Private whereClausesField() As WhereClauseType
    
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each entry is an Attribute child inside the Attributes wrapper. With IsNullable false, a
    ''' Nothing entry is skipped rather than written as nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=false)>  _
    Public Property Attributes() As RecordInfoNVType()
        Get
            Return Me.attributesField
        End Get
        Set(ByVal value() As RecordInfoNVType)
            Me.attributesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each string becomes an Item child. The routines fill these from the SpecifiedItems attribute
    ''' list.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Item", IsNullable:=false)>  _
    Public Property SpecifiedItems() As String()
        Get
            Return Me.specifiedItemsField
        End Get
        Set(ByVal value() As String)
            Me.specifiedItemsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each entry is a PassThrough child carrying its name, value and value type.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("PassThrough", IsNullable:=false)>  _
    Public Property PassThroughs() As PassThroughNVType()
        Get
            Return Me.passThroughsField
        End Get
        Set(ByVal value() As PassThroughNVType)
            Me.passThroughsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each binding is an Event child, and the array is Nothing when the compositor has no
    ''' bindings.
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
    
    ''' <summary>
    ''' Each clause is a WhereClause child. Array order is the order the clauses are rebuilt in when
    ''' read back.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("WhereClause", IsNullable:=false)>  _
    Public Property WhereClauses() As WhereClauseType()
        Get
            Return Me.whereClausesField
        End Get
        Set(ByVal value() As WhereClauseType)
            Me.whereClausesField = value
        End Set
    End Property
End Class

'<xsd:simpleType name="ComponentType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum ComponentType
    ''' <summary>
    ''' Value 0, so it is the default of an unset ComponentType field. Members are serialized by
    ''' name.
    ''' </summary>
    Unspecified
    Page
    Master
End Enum

'<xsd:simpleType name="ComponentSubType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum ComponentSubType
    ''' <summary>
    ''' The only member, so it is both the default and the only text accepted when reading.
    ''' </summary>
    Unspecified
End Enum

'<xsd:simpleType name="SQLOperationType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum SQLOperationType
    ''' <summary>
    ''' The only member, and also the default of an unset field.
    ''' </summary>
    None
End Enum

'<xsd:simpleType name="QueryOperatorType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum QueryOperatorType
    ''' <summary>
    ''' The only member. ParseOrKeep keeps it when a clause has no "Operator" entry.
    ''' </summary>
    EqualTo
End Enum

'<xsd:simpleType name="QueryContentTypeType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum QueryContentTypeType
    ''' <summary>
    ''' The only member, and also the default of an unset field.
    ''' </summary>
    Unknown
End Enum

'<xsd:simpleType name="OperandValueType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum OperandValueType
    ''' <summary>
    ''' The only member, kept as the operand type when "Operand.Type" is missing.
    ''' </summary>
    Formula
End Enum

'<xsd:simpleType name="IgnoreBlankStringType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum IgnoreBlankStringType
    ''' <summary>
    ''' The only member, kept when a clause has no "IgnoreBlankString" entry.
    ''' </summary>
    No
End Enum

'<xsd:simpleType name="CompareDFKAType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum CompareDFKAType
    ''' <summary>
    ''' Bracketed because Default is a keyword. The serialized name is still "Default".
    ''' </summary>
    [Default]
End Enum

'<xsd:simpleType name="PassThroughValueType">
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.galvavik.com/designer")>  _
Public Enum PassThroughValueType
    ''' <summary>
    ''' The type AddOrModifyProperty gives a property that is new under the ignoreCase overload.
    ''' </summary>
    InlineHtmlEncoded
End Enum

End Namespace
