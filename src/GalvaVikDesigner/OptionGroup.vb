' Defines XmlSerializer-mapped types for a tree of option settings. An OptionGroup holds options,
' nested groups and panel styles, and each Option may carry a ValueDescriptor that is either a
' numeric ValueRange or a ValueList of OptnListItem entries. Properties marked as attributes
' become XML attributes, the rest become child elements, and array properties become repeated
' sibling elements with no wrapper. OptionGroup, Option and OptnListItem round-trip through a
' string with GetFromString and SaveToXMLstring, and Clone uses that round trip to make a deep
' copy. MoveOptionGroup and MoveOption rearrange the tree by matching names, and always put a
' clone, never the passed object, into the target.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml


''' <summary>
''' Serialized on its own, the root element is named OptionGroup. Inside another group it appears as
''' an optiongroup element, so the same type nests to any depth.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class OptionGroup

    Private displaynameField As String

    Private descriptionField As String

    ''' <summary>
    ''' Nothing when no option elements were read. MoveOption skips a Nothing source array and
    ''' treats a Nothing target array as empty.
    ''' </summary>
    Private optionField() As [Option]

    ''' <summary>
    ''' Child groups of this same type, which is what makes the structure a tree.
    ''' </summary>
    Private optiongroupField() As OptionGroup

    Private panelstyleField() As PanelStyle

    Private nameField As String

    Private featureField As String

    ''' <summary>
    ''' Kept as the text read from XML, and nothing in this file sorts by it.
    ''' </summary>
    Private displayorderField As String

    '''<remarks/>
    Public Property displayname() As String
        Get
            Return Me.displaynameField
        End Get
        Set(ByVal value As String)
            Me.displaynameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("option")> _
    Public Property [option]() As [Option]()
        Get
            Return Me.optionField
        End Get
        Set(ByVal value As [Option]())
            Me.optionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("optiongroup")> _
    Public Property optiongroup() As OptionGroup()
        Get
            Return Me.optiongroupField
        End Get
        Set(ByVal value As OptionGroup())
            Me.optiongroupField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("panelstyle")> _
    Public Property panelstyle() As PanelStyle()
        Get
            Return Me.panelstyleField
        End Get
        Set(ByVal value As PanelStyle())
            Me.panelstyleField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property feature() As String
        Get
            Return Me.featureField
        End Get
        Set(ByVal value As String)
            Me.featureField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
    Public Property displayorder() As String
        Get
            Return Me.displayorderField
        End Get
        Set(ByVal value As String)
            Me.displayorderField = value
        End Set
    End Property

    ''' <summary>
    ''' Expects a root element named after the class, as SaveToXMLstring writes it. Malformed text
    ''' or a different root makes Deserialize throw InvalidOperationException.
    ''' </summary>
    Public Shared Function GetFromString(ByVal str As String) As OptionGroup
        Dim mySer As New XmlSerializer(GetType(OptionGroup))
        Dim sReader As New StringReader(str)
        Dim myObj As OptionGroup = CType(mySer.Deserialize(sReader), OptionGroup)
        sReader.Close()
        Return myObj
    End Function

    ''' <summary>
    ''' StringWriter reports UTF-16, so the XML declaration names utf-16. GetFromString reads the
    ''' text straight back because it never goes through bytes.
    ''' </summary>
    Public Shared Function SaveToXMLstring(ByVal myGroup As OptionGroup) As String
        Dim mySer As New XmlSerializer(GetType(OptionGroup))
        Dim sWriter As New StringWriter
        mySer.Serialize(sWriter, myGroup)
        Dim myStr As String = sWriter.ToString()
        sWriter.Close()
        Return myStr
    End Function

    ''' <summary>
    ''' Deep copy by round trip: nested groups, options and their descriptors are new objects, so
    ''' editing the clone leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As OptionGroup
        Return GetFromString(SaveToXMLstring(Me))
    End Function

    ''' <summary>
    ''' Matches groups by name, not by reference. Trace: from holds A, B, C and to holds B, D;
    ''' moving B leaves from with A, C and to with a clone of B in B's old slot, then D. If to held
    ''' only D, the clone would be appended after D. Either parent may be Nothing, and that side is
    ''' then skipped.
    ''' </summary>
    Public Shared Sub MoveOptionGroup(ByVal fromParentOptionGroup As OptionGroup, ByVal toParentOptionGroup As OptionGroup, ByVal optionGroupToMove As OptionGroup)
        Dim arrGroupsList As New Generic.List(Of OptionGroup)
        ' Every group sharing the name is dropped. The array is replaced by a new one, so removing
        ' the only child leaves an empty array rather than Nothing.
        If fromParentOptionGroup IsNot Nothing AndAlso fromParentOptionGroup.optiongroup IsNot Nothing Then
            For Each grp As OptionGroup In fromParentOptionGroup.optiongroup
                ' optionGroupToMove must not be Nothing once either loop runs. With the default
                ' binary comparison, names match case-sensitively, and a Nothing name equals an
                ' empty one.
                If grp.name <> optionGroupToMove.name Then
                    arrGroupsList.Add(grp)
                End If
            Next
            fromParentOptionGroup.optiongroup = arrGroupsList.ToArray
        End If
        If toParentOptionGroup IsNot Nothing Then
            arrGroupsList = New Generic.List(Of OptionGroup)
            Dim optFound As Boolean = False
            ' A Nothing array is read as empty, so adding the first child group creates the
            ' parent's array.
            For Each grp As OptionGroup In If(toParentOptionGroup.optiongroup, New OptionGroup() {})
                If grp.name = optionGroupToMove.name Then
                    ' Each matching entry gets its own clone, so duplicates in the target stay
                    ' separate objects.
                    arrGroupsList.Add(optionGroupToMove.Clone)
                    optFound = True
                Else
                    arrGroupsList.Add(grp)
                End If
            Next
            ' When from and to are the same group, the first block has already removed the name,
            ' so the group ends up appended at the end.
            If optFound = False Then
                arrGroupsList.Add(optionGroupToMove.Clone)
            End If
            toParentOptionGroup.optiongroup = arrGroupsList.ToArray
        End If
    End Sub
    
End Class

''' <summary>
''' Inside a group an option appears as an option element; serialized alone, its root element is
''' named Option.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class [Option]

    ''' <summary>
    ''' Text as read from XML; nothing in this file converts it according to datatype.
    ''' </summary>
    Private valueField As String

    Private datatypeField As String

    Private defaultvalueField As String

    Private displaynameField As String

    Private descriptionField As String

    Private converterField As String

    ''' <summary>
    ''' Child element holding either an optionrange or an optionlist, or Nothing when the option has
    ''' neither.
    ''' </summary>
    Private valuedescriptorField As ValueDescriptor

    Private nameField As String

    ''' <summary>
    ''' An attribute kept as a string, so any text, such as true or 1, is carried through unchanged.
    ''' </summary>
    Private readonlyField As String

    Private featureField As String

    Private displayorderField As String

    '''<remarks/>
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    '''<remarks/>
    Public Property datatype() As String
        Get
            Return Me.datatypeField
        End Get
        Set(ByVal value As String)
            Me.datatypeField = value
        End Set
    End Property

    '''<remarks/>
    Public Property defaultvalue() As String
        Get
            Return Me.defaultvalueField
        End Get
        Set(ByVal value As String)
            Me.defaultvalueField = value
        End Set
    End Property

    '''<remarks/>
    Public Property displayname() As String
        Get
            Return Me.displaynameField
        End Get
        Set(ByVal value As String)
            Me.displaynameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    Public Property converter() As String
        Get
            Return Me.converterField
        End Get
        Set(ByVal value As String)
            Me.converterField = value
        End Set
    End Property

    '''<remarks/>
    Public Property valuedescriptor() As ValueDescriptor
        Get
            Return Me.valuedescriptorField
        End Get
        Set(ByVal value As ValueDescriptor)
            Me.valuedescriptorField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property [readonly]() As String
        Get
            Return Me.readonlyField
        End Get
        Set(ByVal value As String)
            Me.readonlyField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property feature() As String
        Get
            Return Me.featureField
        End Get
        Set(ByVal value As String)
            Me.featureField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
    Public Property displayorder() As String
        Get
            Return Me.displayorderField
        End Get
        Set(ByVal value As String)
            Me.displayorderField = value
        End Set
    End Property


    ''' <summary>
    ''' Same round trip as OptionGroup.GetFromString, with the root element named Option.
    ''' </summary>
    Public Shared Function GetFromString(ByVal str As String) As [Option]
        Dim mySer As New XmlSerializer(GetType([Option]))
        Dim sReader As New StringReader(str)
        Dim myObj As [Option] = CType(mySer.Deserialize(sReader), [Option])
        sReader.Close()
        Return myObj
    End Function

    Public Shared Function SaveToXMLstring(ByVal myOption As [Option]) As String
        Dim mySer As New XmlSerializer(GetType([Option]))
        Dim sWriter As New StringWriter
        mySer.Serialize(sWriter, myOption)
        Dim myStr As String = sWriter.ToString()
        sWriter.Close()
        Return myStr
    End Function

    ''' <summary>
    ''' Deep copy that includes the ValueDescriptor and whatever range or list it holds.
    ''' </summary>
    Public Function Clone() As [Option]
        Return GetFromString(SaveToXMLstring(Me))
    End Function

    ''' <summary>
    ''' Same name-based move as MoveOptionGroup. A parent whose option array is Nothing has no
    ''' options.
    ''' </summary>
    Public Shared Sub MoveOption(ByVal fromParentOptionGroup As OptionGroup, ByVal toParentOptionGroup As OptionGroup, ByVal optToMove As [Option])
        Dim OptList As New Generic.List(Of [Option])
        If fromParentOptionGroup IsNot Nothing AndAlso fromParentOptionGroup.[option] IsNot Nothing Then
            For Each opt As [Option] In fromParentOptionGroup.[option]
                ' optToMove must not be Nothing while either loop runs. Every option sharing its
                ' name is removed from the source.
                If opt.name <> optToMove.name Then
                    OptList.Add(opt)
                End If
            Next
            fromParentOptionGroup.[option] = OptList.ToArray
        End If
        If toParentOptionGroup IsNot Nothing Then
            OptList = New Generic.List(Of [Option])
            Dim optFound As Boolean = False
            ' Example: to holds X, Y and optToMove is named Y; the result is X followed by a clone
            ' of Y in the old Y's place.
            For Each opt As [Option] In If(toParentOptionGroup.[option], New [Option]() {})
                If opt.name = optToMove.name Then
                    OptList.Add(optToMove.Clone)
                    optFound = True
                Else
                    OptList.Add(opt)
                End If
            Next
            ' Appended last when no name matched, which is also what happens when from and to are
            ' the same group.
            If optFound = False Then
                OptList.Add(optToMove.Clone)
            End If
            toParentOptionGroup.[option] = OptList.ToArray
        End If
    End Sub
End Class

''' <summary>
''' Wraps one choice element, and the element name decides which type is read back.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class ValueDescriptor

    ''' <summary>
    ''' An optionrange element deserializes to ValueRange and an optionlist element to ValueList.
    ''' When writing, the runtime type picks the element name, and a value of any other type cannot
    ''' be serialized.
    ''' </summary>
    Private itemField As Object

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("optionrange", GetType(ValueRange)), _
     System.Xml.Serialization.XmlElementAttribute("optionlist", GetType(ValueList))> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = value
        End Set
    End Property
End Class

<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class ValueList

    ''' <summary>
    ''' optionitem elements sit directly under optionlist with no wrapper, and their order in the
    ''' XML is kept in the array.
    ''' </summary>
    Private optionitemField() As OptnListItem

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("optionitem")> _
    Public Property optionitem() As OptnListItem()
        Get
            Return Me.optionitemField
        End Get
        Set(ByVal value As OptnListItem())
            Me.optionitemField = value
        End Set
    End Property
End Class

''' <summary>
''' value and feature are attributes, while displayname and description are child elements of each
''' optionitem.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class OptnListItem

    Private displaynameField As String

    Private descriptionField As String

    Private valueField As String

    Private featureField As String

    '''<remarks/>
    Public Property displayname() As String
        Get
            Return Me.displaynameField
        End Get
        Set(ByVal value As String)
            Me.displaynameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property feature() As String
        Get
            Return Me.featureField
        End Get
        Set(ByVal value As String)
            Me.featureField = value
        End Set
    End Property

    ''' <summary>
    ''' The root element expected here is OptnListItem, not optionitem, so a fragment cut from an
    ''' optionlist must be renamed before this can read it.
    ''' </summary>
    Public Shared Function GetFromString(ByVal str As String) As OptnListItem
        Dim mySer As New XmlSerializer(GetType(OptnListItem))
        Dim sReader As New StringReader(str)
        Dim myObj As OptnListItem = CType(mySer.Deserialize(sReader), OptnListItem)
        sReader.Close()
        Return myObj
    End Function

    Public Shared Function SaveToXMLstring(ByVal myItem As OptnListItem) As String
        Dim mySer As New XmlSerializer(GetType(OptnListItem))
        Dim sWriter As New StringWriter
        mySer.Serialize(sWriter, myItem)
        Dim myStr As String = sWriter.ToString()
        sWriter.Close()
        Return myStr
    End Function

    ''' <summary>
    ''' Deep copy through the same string round trip.
    ''' </summary>
    Public Function Clone() As OptnListItem
        Return GetFromString(SaveToXMLstring(Me))
    End Function
End Class

''' <summary>
''' Same shape as Option minus the descriptor: a value, a default and a set of available values,
''' with no string or clone helpers.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class ToolBoxStyle

    Private valueField As String

    Private defaultvalueField As String

    Private displaynameField As String

    Private descriptionField As String

    ''' <summary>
    ''' Each string becomes its own availablevalue element, so three values give three sibling
    ''' elements.
    ''' </summary>
    Private availablevalueField() As String

    Private nameField As String

    Private displayorderField As String

    '''<remarks/>
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    '''<remarks/>
    Public Property defaultvalue() As String
        Get
            Return Me.defaultvalueField
        End Get
        Set(ByVal value As String)
            Me.defaultvalueField = value
        End Set
    End Property

    '''<remarks/>
    Public Property displayname() As String
        Get
            Return Me.displaynameField
        End Get
        Set(ByVal value As String)
            Me.displaynameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("availablevalue")> _
    Public Property availablevalue() As String()
        Get
            Return Me.availablevalueField
        End Get
        Set(ByVal value As String())
            Me.availablevalueField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")> _
    Public Property displayorder() As String
        Get
            Return Me.displayorderField
        End Get
        Set(ByVal value As String)
            Me.displayorderField = value
        End Set
    End Property
End Class

''' <summary>
''' Serializes as an empty panelstyle element carrying only the stylename attribute.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class PanelStyle

    Private stylenameField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property stylename() As String
        Get
            Return Me.stylenameField
        End Get
        Set(ByVal value As String)
            Me.stylenameField = value
        End Set
    End Property
End Class

''' <summary>
''' Numeric bounds are attributes of optionrange, and description is a child element.
''' </summary>
<System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class ValueRange

    Private descriptionField As String

    Private minField As Double

    ''' <summary>
    ''' XmlSerializer writes min only when minSpecified is True, and sets it True when the attribute
    ''' is read. So an optionrange with only max="10" yields min 0 with minSpecified False, which
    ''' tells an absent bound from a real zero.
    ''' </summary>
    Private minFieldSpecified As Boolean

    Private maxField As Double

    ''' <summary>
    ''' Same rule for max: if max is set in code without setting maxSpecified, the value is left out
    ''' of the XML and so out of any Clone of the owning option.
    ''' </summary>
    Private maxFieldSpecified As Boolean

    '''<remarks/>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property min() As Double
        Get
            Return Me.minField
        End Get
        Set(ByVal value As Double)
            Me.minField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property minSpecified() As Boolean
        Get
            Return Me.minFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property max() As Double
        Get
            Return Me.maxField
        End Get
        Set(ByVal value As Double)
            Me.maxField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property maxSpecified() As Boolean
        Get
            Return Me.maxFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxFieldSpecified = value
        End Set
    End Property
End Class
