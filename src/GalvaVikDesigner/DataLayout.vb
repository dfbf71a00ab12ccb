' Holds one serializable layout section. XmlSerializer writes Prolog, each Row and Epilog as child
' elements, TableAttributes as an array of Attribute items, and Name, Type and PanelControlName as
' XML attributes. The backing fields sit behind plain properties. The operations in the other
' partial part read and rebuild the Row and TableAttributes arrays and serialize through these
' properties. _layoutMgr has no public property, so it never reaches the XML.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.CodeDom.Compiler

<Serializable(), DesignerCategory("code"), GeneratedCode("xsd", "2.0.50727.42"), DebuggerStepThrough()> _
Partial Public Class DataLayout

#Region "Declaration"

    Private prologField As DataType
    Private rowField() As RowControl
    Private epilogField As DataType
    Private tableAttributesField() As AttributeType
    Private nameField As String
    Private typeField As LayoutType
    Private panelControlNameField As String

    ''' <summary>
    ''' Built on the first LayoutManager call from Type and reused afterwards. Clone does not copy
    ''' it, so a cloned layout creates its own manager.
    ''' </summary>
    Private _layoutMgr As BaseLayout

#End Region

#Region "Public Properties"
    Public Property Prolog() As DataType
        Get
            Return Me.prologField
        End Get
        Set(ByVal value As DataType)
            Me.prologField = value
        End Set
    End Property

    <XmlElement("Row")> _
    Public Property Row() As RowControl()
        Get
            Return Me.rowField
        End Get
        Set(ByVal value As RowControl())
            Me.rowField = value
        End Set
    End Property

    Public Property Epilog() As DataType
        Get
            Return Me.epilogField
        End Get
        Set(ByVal value As DataType)
            Me.epilogField = value
        End Set
    End Property

    <XmlArrayItem("Attribute", IsNullable:=False)> _
    Public Property TableAttributes() As AttributeType()
        Get
            Return Me.tableAttributesField
        End Get
        Set(ByVal value As AttributeType())
            Me.tableAttributesField = value
        End Set
    End Property

    <XmlAttribute()> _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    ''' <summary>
    ''' With DefaultValue(Panel), XmlSerializer leaves the Type attribute out when it equals Panel.
    ''' When that attribute is missing on read, the Panel value set by the constructor stays.
    ''' </summary>
    <XmlAttribute(), DefaultValue(LayoutType.Panel)> _
    Public Property Type() As LayoutType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As LayoutType)
            Me.typeField = value
        End Set
    End Property

    ''' <remarks>Used to store the name of the panel (inside the attribute
    ''' editor)</remarks>
    <DefaultValue(""), XmlAttribute()> _
    Public Property PanelControlName() As String
        Get
            Return Me.panelControlNameField
        End Get
        Set(ByVal value As String)
            Me.panelControlNameField = value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        Me.typeField = LayoutType.Panel
        Me.panelControlNameField = ""
    End Sub

    ''' <summary>
    ''' This constructor does not chain to the parameterless one, so PanelControlName stays Nothing
    ''' instead of "". XmlSerializer still needs the parameterless constructor for deserialization.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal type As LayoutType)
        Me.Type = type
        Me.Name = name
    End Sub
End Class
