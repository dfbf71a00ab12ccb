Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.IO
Imports System.CodeDom.Compiler


Imports <xmlns:ns="LayoutDefinition.xsd">

''' <summary>
''' Namespace "" writes the root element without an XML namespace, and files read back must
''' match that.
''' </summary>
<XmlRoot(Namespace:="", IsNullable:=True), Serializable(), DebuggerStepThrough(), GeneratedCode("xsd", "2.0.50727.42"), DesignerCategory("code")> _
Public Class LayoutDefinition

    ''' <summary>
    ''' These values are tab names. BlankPanelLayout adds "Panels", "ThirdParty", "GEN" and
    ''' "ASPX" as literals, so renaming one of those constants needs the same change there.
    ''' </summary>
    Public Const FieldValueTabPage As String = "FieldValue"
    Public Const FieldLabelTabPage As String = "FieldLabel"
    Public Const PanelsTabPage As String = "Panels"
    Public Const ASPXTabPage As String = "ASPX"
    Public Const GENTabPage As String = "GEN"
    Public Const NoObjectTabPage As String = "NoObject"

    Public Const RecordPanel As String = "Record"
    Public Const TablePanel As String = "Table"

    'this section is for filters
    Public Const FiltersTabPage As String = "Filters"
    Public Const FilterButtonsTabPage As String = "FilterButtons"
    Public Const ButtonsTabPage As String = "Buttons"
    Public Const FieldFiltersTabPage As String = "FieldFilters"
    Public Const AboveColumnFilterTabPage As String = "AboveColumnFilters"
    Public Const SearchFiltersTabPage As String = "SearchFilters"
    Public Const TotalsTabPage As String = "Totals"
    Public Const ThirdPartyTabPage As String = "ThirdParty"
    Public Const HeaderTabPage As String = "Header"
    Public Const FooterTabPage As String = "Footer"
    Public Const MenuTabPage As String = "Menu"

    ''' <summary>
    ''' Added this constant so LayoutDefinitionFilter and 
    ''' LayoutDefinitionFilterInstance can use the string and avoid a typo.
    ''' </summary>
    Public Const RowButtonsTabPage As String = "RowButtons"

    ''' <summary>
    ''' Added this constant so LayoutDefinitionFilter and 
    ''' LayoutDefinitionFilterInstance can use the string and avoid a typo.
    ''' </summary>
    Public Const PageButtonsTabPage As String = "PageButtons"



#Region "Properties"

    ''' <summary>
    ''' Layout serializes as repeated Layout elements with no wrapper element. It stays Nothing
    ''' when the XML has none.
    ''' </summary>
    Private layoutField() As DataLayout
    ''' <summary>
    ''' Starts as "" to match DefaultValue(""), so an empty TempString is left out of the XML
    ''' and reads back as "".
    ''' </summary>
    Private tempStringField As String = ""

    ''' <remarks/>
    <XmlElement("Layout")> _
    Public Property Layout() As DataLayout()
        Get
            Return Me.layoutField
        End Get
        Set(ByVal value As DataLayout())
            Me.layoutField = value
        End Set
    End Property

    ''' <remarks/>
    <DefaultValue("")> _
    Public Property TempString() As String
        Get
            Return Me.tempStringField
        End Get
        Set(ByVal value As String)
            Me.tempStringField = value
        End Set
    End Property
#End Region

    Public Function GetXMLstring() As String
        Dim ser As XmlSerializer = New XmlSerializer(GetType(LayoutDefinition))
        Dim sr As StringWriter = New StringWriter()
        ser.Serialize(sr, Me)  'Save to Writer
        ' StringWriter is UTF-16, so the XML declaration in the result names utf-16.
        GetXMLstring = sr.ToString
        sr.Close()
    End Function

    'clone
    Public Function Clone() As LayoutDefinition
        ' This is a deep copy by XML round trip, so only serialized members carry over. A
        ' failed parse gives Nothing, because GetLayoutFromString catches every exception.
        Return GetLayoutFromString(GetXMLstring)
    End Function

    ''' <summary>Returns the section. A section represents detail section,
    ''' header section, etc.</summary>
    ''' <param name="sectionName">The section type.</param>
    ''' <returns>Returns a null if the LayoutType is not available</returns>
    Public Function GetLayoutSection(ByVal sectionName As SectionNameType) As DataLayout
        Try
            ' Matching uses the enum member name, so section Name values in the XML must spell
            ' it exactly, case included.
            If sectionName.ToString Is Nothing OrElse sectionName.ToString.Trim = "" Then
                Return Nothing
            End If

            If Not Me.Layout Is Nothing Then
                For Each section As DataLayout In Me.Layout
                    If section.Name = sectionName.ToString Then
                        Return section
                    End If
                Next
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Returns the Total Column span attributes count for a particular DataSection name.</summary>
    ''' <param name="layoutName">The layout name to search.</param>
    ''' <returns>Num of colspan</returns>
    ''' <remarks></remarks>
    Public Function GetColumnSpanCount(ByVal layoutName As String) As Integer
        ' Layout must not be Nothing here. Only the first row of the first same-named layout
        ' that has rows is counted, and no match returns 0. Example: first-row colspans 2, 1
        ' and 3 give 6.
        Dim ColumnSpanCount As Integer = 0
        Dim layout As DataLayout
        For Each layout In Me.Layout
            If layout.Name = layoutName Then
                Dim r As RowControl() = layout.Row
                If Not r Is Nothing AndAlso r.Length > 0 Then
                    For i As Integer = 0 To r(0).Cell.Length - 1
                        ColumnSpanCount = ColumnSpanCount + AttributeType.GetAttributeIntValue(r(0).Cell(i).CellAttributes, "colspan", 1)
                    Next
                    Return ColumnSpanCount
                End If
            End If
        Next
    End Function

    ''' <summary>Get all of the cell inside this layoutdefinition. It includes
    ''' all Section.</summary>
    Public Function GetAllCell() As ArrayList
        Dim arr As ArrayList = New ArrayList
        Dim layout As DataLayout
        ' Cells come out in layout order, then row order. Layouts or rows without arrays are
        ' skipped.
        If Not Me.Layout Is Nothing Then
            For Each layout In Me.Layout
                Dim r As RowControl() = layout.Row
                If Not r Is Nothing Then
                    For Each row As RowControl In r
                        Dim c As ColumnControl() = row.Cell
                        If Not c Is Nothing Then
                            arr.AddRange(c)
                        End If
                    Next
                End If
            Next
        End If
        Return arr
    End Function

    ''' <summary>Get the layout by type.</summary>
    Public Function GetLayoutByType(ByVal layoutType As LayoutType) As DataLayout
        Dim result As DataLayout = Nothing
        If Not Me.Layout Is Nothing Then
            For Each layout As DataLayout In Me.Layout
                If layout.Type = layoutType Then
                    result = layout
                    Exit For
                End If
            Next
        End If

        Return result
    End Function

    ''' <summary>Remove a layout by type.</summary>
    Public Sub RemoveLayoutByType(ByVal layoutType As LayoutType)
        Dim arr As ArrayList = New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each layout As DataLayout In Me.Layout
                If layout.Type <> layoutType Then
                    arr.Add(layout)
                End If
            Next
        End If
        ' Every layout of the type is removed. Afterwards Layout is never Nothing; at worst it
        ' is a zero-length array.
        Me.Layout = arr.ToArray(GetType(DataLayout))
    End Sub


    Public Shared Function GetFromXML(ByVal path As String) As LayoutDefinition
        Dim ser As XmlSerializer = New XmlSerializer(GetType(LayoutDefinition))
        ' Read failures and malformed XML throw to the caller, unlike GetLayoutFromString.
        Using sr As StreamReader = New StreamReader(path)

            Dim s As LayoutDefinition = CType(ser.Deserialize(sr), LayoutDefinition)
            sr.Close()

            Return s
        End Using
    End Function

    Public Shared Function SaveToXML(ByVal path As String, ByVal myLayout As LayoutDefinition) As Boolean
        Dim ser As XmlSerializer = New XmlSerializer(GetType(LayoutDefinition))
        ' StreamWriter overwrites an existing file and writes UTF-8. The function returns True
        ' or throws; it never returns False.
        Using sr As StreamWriter = New StreamWriter(path)
            ser.Serialize(sr, myLayout)
            sr.Close()
        End Using
        Return True
    End Function
    Public Shared Function GetLayoutFromString(ByVal layoutDef As String) As LayoutDefinition
        Try
            'Create a temporary Stringreader containing a new document

            Dim StringRead As New StringReader(layoutDef)

            'The XMLReader creates a new input sourcce stream (actual file) based on the input document

            Dim XmlRead As New Xml.XmlTextReader(StringRead)
            ' With no resolver, DTDs or external entities referenced in the string are not
            ' fetched.
            XmlRead.XmlResolver = Nothing

            'Create a new instance of LayoutDefinition type

            Dim Temp As LayoutDefinition

            'Create the new XMLSerializer

            Dim Ser As New XmlSerializer(GetType(LayoutDefinition))

            'Deseriaze from the XMLReader input source into the tempory LayoutDefinition
            Temp = CType(Ser.Deserialize(XmlRead), LayoutDefinition)

            Return Temp

        Catch ex As Exception
            ' Any parse or deserialization failure returns Nothing, and callers such as Clone
            ' must check for it.
            Return Nothing
        End Try
    End Function
    'Inputs: Panel Name,  Type 
    'Returns: Layout 
    Public Function GetDataLayout(ByVal panelCtrlName As String, ByVal type As LayoutType) As DataLayout
        If Me.Layout Is Nothing Then
            Return Nothing
        End If

        For Each datalayout As DataLayout In Me.Layout
            ' VB string = treats Nothing and "" as equal, so "" also finds layouts whose
            ' PanelControlName is Nothing.
            If datalayout.PanelControlName = panelCtrlName AndAlso datalayout.Type = type Then
                Return datalayout
            End If
        Next

        Return Nothing
    End Function

    Public Shared Function CreateCell(ByVal CellValue As String) As ColumnControl
        Dim NewCell As ColumnControl = New ColumnControl
        NewCell.Value = CellValue
        Return NewCell
    End Function
End Class
