' Declares the layout kinds, row section kinds and section names for data layouts, plus the table
' panel layout. TablePanelLayout hands its DataLayout to the base class, builds its tab names
' lazily on first read, and loads a prototype layout from an XML file.
Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections
Imports Microsoft.VisualBasic

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute()> _
Public Enum LayoutType
    PanelHeader
    SearchAndFilter
    PanelButton
    RecordGrid
    TableGridRegular
    TableGridScrolling
    RecordPanel
    TablePanel
    Panel
    BlankPanel
    PageButton
    RootLayout
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute()> _
Public Enum RowSectionType
    Header
    Repeater
    Totals
    Others
End Enum

Public Enum SectionNameType
    SearchandFilter
    Button
    AboveNonRepeater
    Repeater
    BelowNonRepeater
    PageButtons
    EmptyPanel
End Enum

Public Class TablePanelLayout
    Inherits BaseLayout

    Public Overrides Property TabsList() As ArrayList
        Get
            ' The list is built once and cached, so IsMaster is read only on the first get;
            ' changing it later leaves the list unchanged while _tabsList stays set.
            If _tabsList Is Nothing Then
                Dim tabList As ArrayList = New ArrayList
                tabList.Add("FieldValue")
                tabList.Add("FieldLabel")
                tabList.Add("Panels")
                tabList.Add("Filters")
                tabList.Add("Buttons")
                ' Master layouts get seven tabs and others eight, with ThirdParty between Buttons
                ' and GEN.
                If Not IsMaster Then tabList.Add("ThirdParty")
                tabList.Add("GEN")
                tabList.Add("ASPX")
                _tabsList = tabList
            End If
            Return _tabsList
        End Get
        Set(ByVal Value As ArrayList)
            MyBase.TabsList = Value
        End Set
    End Property

    Sub New(ByVal dataLayout As DataLayout)
        MyBase.New(dataLayout)
    End Sub

    Public Overrides Function GetPrototype() As DataLayout
        ' The path joins the LayoutDefinition and Prototype folder names with the Table Panel.xml
        ' file name.
        Dim path As String = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Table Panel.xml")

        Return DataLayout.GetFromXML(path)
    End Function

End Class
