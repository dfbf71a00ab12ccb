Imports System.IO
Imports GalvaVik.Designer

Public Class LayoutTests

    ''' <summary>
    ''' Three layouts: search-and-filter, a TableGridRegular named Repeater whose header has a
    ''' colspan-2 cell and a label cell and whose repeater row has a rowspan-2 cell, a value cell
    ''' and an empty cell, and a panel tied to OrdersPanel.
    ''' </summary>
    Private Const Definition As String =
        "<LayoutDefinition>" &
        "<Layout Name=""SearchandFilter"" Type=""SearchAndFilter""><Row><Cell><Value>GEN:Filter</Value></Cell></Row></Layout>" &
        "<Layout Name=""Repeater"" Type=""TableGridRegular"">" &
        "<Row Type=""Header""><Cell><CellAttributes><Attribute><Name>colspan</Name><AttributeValue>2</AttributeValue></Attribute></CellAttributes></Cell>" &
        "<Cell><Value>GEN:FieldLabel</Value></Cell></Row>" &
        "<Row Type=""Repeater""><Cell><CellAttributes><Attribute><Name>rowspan</Name><AttributeValue>2</AttributeValue></Attribute></CellAttributes></Cell>" &
        "<Cell><Value>GEN:FieldValue</Value></Cell><Cell /></Row>" &
        "</Layout>" &
        "<Layout Name=""Button"" Type=""Panel"" PanelControlName=""OrdersPanel""><Row><Cell /></Row></Layout>" &
        "</LayoutDefinition>"

    <Fact>
    Public Sub LayoutDefinitionReadsSavesAndFindsItsLayouts()
        Using folder As New TestFolder
            Dim file As String = folder.Write("page.xml", Definition)
            ' The definition is read, saved over the same file, read again and parsed back from
            ' its string; the last result must match the first read exactly.
            Dim definitionFromFile As LayoutDefinition = LayoutDefinition.GetFromXML(file)
            Assert.True(LayoutDefinition.SaveToXML(file, definitionFromFile))
            Dim ld As LayoutDefinition = LayoutDefinition.GetLayoutFromString(LayoutDefinition.GetFromXML(file).GetXMLstring())

            Assert.Equal(3, ld.Layout.Length)
            ' GetLayoutSection finds a layout by its Name, so Repeater matches the grid, and
            ' PageButtons, naming no layout, gives Nothing.
            Assert.Equal(LayoutType.TableGridRegular, ld.GetLayoutSection(SectionNameType.Repeater).Type)
            Assert.Null(ld.GetLayoutSection(SectionNameType.PageButtons))
            Assert.Equal("SearchandFilter", ld.GetLayoutByType(LayoutType.SearchAndFilter).Name)
            ' GetDataLayout needs both the panel control name and the type to match.
            Assert.Equal("Button", ld.GetDataLayout("OrdersPanel", LayoutType.Panel).Name)
            Assert.Null(ld.GetDataLayout("OrdersPanel", LayoutType.RecordPanel))
            ' The header spans 2 + 1 = 3 and the repeater row 1 + 1 + 1 = 3, so the width is 3; a
            ' name with no layout gives 0.
            Assert.Equal(3, ld.GetColumnSpanCount("Repeater"))
            Assert.Equal(0, ld.GetColumnSpanCount("Missing"))
            ' Cells across all layouts: 1 + 2 + 3 + 1 = 7.
            Assert.Equal(7, ld.GetAllCell().Count)
            Assert.Equal("GEN:Panel", LayoutDefinition.CreateCell("GEN:Panel").Value)

            ' Removing the grid from the clone leaves the original with three layouts.
            Dim copy As LayoutDefinition = ld.Clone()
            copy.RemoveLayoutByType(LayoutType.TableGridRegular)
            Assert.Equal(2, copy.Layout.Length)
            Assert.Equal(3, ld.Layout.Length)
            Assert.Equal(ld.GetXMLstring(), definitionFromFile.GetXMLstring())
        End Using
    End Sub

    <Fact>
    Public Sub MalformedLayoutTextGivesNothingOrThrows()
        ' The two classes fail differently on broken text: LayoutDefinition gives Nothing,
        ' DataLayout throws.
        Assert.Null(LayoutDefinition.GetLayoutFromString("<LayoutDefinition><Layout>"))
        Assert.ThrowsAny(Of Exception)(Function() DataLayout.GetFromString("<DataLayout><Row>"))
    End Sub

    <Fact>
    Public Sub DataLayoutRowsBlocksAttributesAndCopies()
        Dim grid As DataLayout = LayoutDefinition.GetLayoutFromString(Definition).GetLayoutSection(SectionNameType.Repeater)

        Assert.Single(grid.GetRowsByType(RowSectionType.Header))
        Assert.Equal(RowSectionType.Repeater, grid.GetSubDataLayoutByRowType(RowSectionType.Repeater).Row(0).Type)
        Assert.Empty(grid.GetRowsByType(RowSectionType.Totals))
        ' Header blocks 2 + 1, repeater 1 x 2 + 1 + 1: 7 blocks over a width of 3.
        Assert.Equal(7, grid.GetNumberOfBlock())
        ' The grid is 3 blocks wide and 2 rows tall.
        Assert.Equal(3, grid.GetNumOfBlockInCol())
        Assert.Equal(2, grid.GetNumOfBlockInRow())
        ' The repeater section counts 4 blocks because its rowspan-2 cell covers two; it holds one
        ' row.
        Assert.Equal(4, grid.GetNumOfBlockInSection(RowSectionType.Repeater))
        Assert.Equal(1, grid.GetNumOfBlockInRowForSection(RowSectionType.Repeater))
        Assert.Equal(5, grid.GetAllCell().Count)
        ' The grid has an empty cell; a layout with no rows counts as having no empty cell, yet
        ' also as having no row and cell.
        Assert.False(grid.HasNoEmptyCell())
        Assert.True(grid.HasRowAndCell())
        Assert.True(New DataLayout().HasNoEmptyCell())
        Assert.False(New DataLayout().HasRowAndCell())

        Dim copy As DataLayout = grid.Clone()
        ' IsEquals compares arrays of layouts, and two Nothing arrays are not equal.
        Assert.True(DataLayout.IsEquals({copy}, {copy.Clone()}))
        Dim changed As DataLayout = copy.Clone()
        ' Rows added to a clone leave its source's two rows alone.
        changed.AddRows(New RowControl() {New RowControl()})
        Assert.Equal(3, changed.Row.Length)
        Assert.Equal(2, copy.Row.Length)
        Assert.False(DataLayout.IsEquals({copy}, {changed}))
        Assert.False(DataLayout.IsEquals(Nothing, Nothing))

        grid.AddAttribute("class", "grid")
        ' Adding matches names by exact case, so Class becomes a second entry beside class.
        grid.AddAttribute("Class", "wide")
        grid.AddAttribute("style", "x")
        ' Removal needs the value to match too; other matches no value, so all three remain.
        grid.RemoveAttribute("CLASS", "other")
        Assert.Equal(3, grid.TableAttributes.Length)
        ' Name and value are compared ignoring case, so Class with GRID removes class=grid but not
        ' Class=wide.
        grid.RemoveAttribute("Class", "GRID")
        Assert.Equal({"Class", "style"}, grid.TableAttributes.Select(Function(a) a.Name).ToArray())
        ' Nothing as the value removes by name alone.
        grid.RemoveAttribute("STYLE", Nothing)
        Assert.Equal("wide", grid.TableAttributes.Single().AttributeValue)

        Dim back As DataLayout = DataLayout.GetFromString(grid.GetXMLString())
        Assert.Equal(grid.GetXMLString(), back.GetXMLString())
    End Sub

    <Fact>
    Public Sub RowsCellsAndAttributesRoundTripAndKeepTheirRules()
        Dim row As New RowControl With {.Type = RowSectionType.Totals, .Name = "sum"}
        row.AddAttribute("class", "tot")
        Dim cell As New ColumnControl With {.Value = "x"}
        cell.AddAttribute("colspan", "3")
        cell.AddAttribute("colspan", "9")
        ' CellSpan reads the colspan of 4 after the round trip; with no rowspan, RowSpan is 1.
        cell.UpdateAttribute("colspan", "4")
        ' The Nothing entry is kept as Nothing by the clone below.
        row.Cell = {cell, Nothing}

        Dim rowBack As RowControl = RowControl.GetFromString(row.GetXMLstring())
        Assert.Equal(RowSectionType.Totals, rowBack.Type)
        Assert.Equal("sum", rowBack.Name)
        Assert.True(rowBack.HasAttribute("class"))
        ' A row's HasAttribute matches by exact case, unlike the shared AttributeType helpers
        ' below.
        Assert.False(rowBack.HasAttribute("Class"))
        Dim cellBack As ColumnControl = ColumnControl.GetFromString(cell.GetXMLstring())
        Assert.Equal(4, cellBack.CellSpan)
        Assert.Equal(1, cellBack.RowSpan)
        ' A missing attribute reads as an empty string, not Nothing.
        Assert.Equal("", cellBack.GetAttributeValue("nothing"))
        Assert.Equal("v", AttributeType.GetFromString(New AttributeType("n", "v").GetXMLstring()).AttributeValue)

        ' Clone copies cells too: changing the copy's first cell leaves the original's x.
        Dim rows() As RowControl = RowControl.Clone({row})
        rows(0).Cell(0).Value = "changed"
        Assert.Null(rows(0).Cell(1))
        Assert.Equal("x", cell.Value)
        ' Cloning Nothing gives an empty array.
        Assert.Empty(ColumnControl.Clone(Nothing))

        Dim attributes() As AttributeType = Nothing
        ' The helpers take the array by reference and create it when it is Nothing.
        AttributeType.AddOrUpdateAttribute(attributes, "Width", "1")
        ' The name matches ignoring case, so this updates Width and renames it width: two entries,
        ' width first.
        AttributeType.AddOrUpdateAttribute(attributes, "width", "2")
        AttributeType.AddOrUpdateAttribute(attributes, "span", "two")
        Assert.Equal(2, attributes.Length)
        Assert.Equal("width", attributes(0).Name)
        Assert.True(AttributeType.HasAttribute(attributes, "WIDTH"))
        Assert.Equal("2", AttributeType.GetAttributeValue(attributes, "Width"))
        ' The integer lookup matches the name by exact case: width gives 2, Width falls back to
        ' the default 7, and so does span, whose value is not a number.
        Assert.Equal(2, AttributeType.GetAttributeIntValue(attributes, "width", 7))
        Assert.Equal(7, AttributeType.GetAttributeIntValue(attributes, "Width", 7))
        Assert.Equal(7, AttributeType.GetAttributeIntValue(attributes, "span", 7))
        ' Removal ignores case and leaves only span; on a Nothing array it returns Nothing.
        AttributeType.RemoveAttribute(attributes, "WIDTH")
        Assert.Equal("span", attributes.Single().Name)
        Assert.Null(AttributeType.RemoveAttribute(Nothing, "x"))
    End Sub

    <Fact>
    Public Sub EachLayoutTypeGetsItsManagerAndTabs()
        ' Each layout type maps to its manager class, and every manager's tab list includes GEN.
        Dim expected As New Dictionary(Of LayoutType, Type) From {
            {LayoutType.BlankPanel, GetType(BlankPanelLayout)}, {LayoutType.PageButton, GetType(PageButtonLayout)},
            {LayoutType.Panel, GetType(PanelLayout)}, {LayoutType.PanelButton, GetType(PanelButtonLayout)},
            {LayoutType.PanelHeader, GetType(PanelHeaderLayout)}, {LayoutType.RecordGrid, GetType(RecordGridLayout)},
            {LayoutType.RecordPanel, GetType(RecordPanelLayout)}, {LayoutType.RootLayout, GetType(RootLayout)},
            {LayoutType.SearchAndFilter, GetType(SearchAndFilterLayout)}, {LayoutType.TableGridRegular, GetType(TableGridRegularLayout)},
            {LayoutType.TableGridScrolling, GetType(TableGridScrollingLayout)}, {LayoutType.TablePanel, GetType(TablePanelLayout)}}
        For Each pair As KeyValuePair(Of LayoutType, Type) In expected
            ' The three flags are, in order, master page, inside a record and inside a table, as
            ' in Tabs below.
            Dim manager As BaseLayout = New DataLayout("x", pair.Key).LayoutManager(False, False, False)
            Assert.IsType(pair.Value, manager)
            Assert.Contains("GEN", manager.TabsList.Cast(Of String)())
        Next

        ' A master root loses ThirdParty and PageButtons; a master panel keeps only GEN and ASPX;
        ' a panel inside a record gains the field tabs, and inside a table also Filters and
        ' Buttons.
        Assert.Equal({"Header", "Menu", "Panels", "ThirdParty", "PageButtons", "Footer", "GEN", "ASPX"}, Tabs(LayoutType.RootLayout, False, False, False))
        Assert.Equal({"Header", "Menu", "Panels", "Footer", "GEN", "ASPX"}, Tabs(LayoutType.RootLayout, True, False, False))
        Assert.Equal({"GEN", "ASPX"}, Tabs(LayoutType.Panel, True, False, False))
        Assert.Equal({"FieldValue", "FieldLabel", "Panels", "ThirdParty", "GEN", "ASPX"}, Tabs(LayoutType.Panel, False, True, False))
        Assert.Equal({"FieldValue", "FieldLabel", "Panels", "Filters", "Buttons", "ThirdParty", "GEN", "ASPX"}, Tabs(LayoutType.Panel, False, False, True))
        Assert.DoesNotContain("ThirdParty", Tabs(LayoutType.TablePanel, True, False, False))
        Assert.Contains("Totals", Tabs(LayoutType.TableGridScrolling, False, False, False))

        Dim blank As BaseLayout = New DataLayout("b", LayoutType.BlankPanel).LayoutManager(False, False, True)
        ' Once a parent is set, the blank panel's tabs are the parent manager's, the very same
        ' list object a new manager for the parent returns; with no parent it has Panels,
        ' ThirdParty, GEN and ASPX.
        blank.ParentDataLayout = New DataLayout("p", LayoutType.Panel)
        Assert.Equal({"FieldValue", "FieldLabel", "Panels", "Filters", "Buttons", "ThirdParty", "GEN", "ASPX"}, blank.TabsList.Cast(Of String)().ToArray())
        Assert.Same(blank.TabsList, blank.ParentDataLayout.LayoutManager(False, False, True).TabsList)
        Assert.Equal({"Panels", "ThirdParty", "GEN", "ASPX"}, Tabs(LayoutType.BlankPanel, False, False, False))
        ' An undefined layout type makes LayoutManager throw.
        Assert.Throws(Of Exception)(Function() New DataLayout("bad", CType(99, LayoutType)).LayoutManager(False, False, False))
    End Sub

    Private Shared Function Tabs(ByVal type As LayoutType, ByVal isMaster As Boolean, ByVal inRecord As Boolean, ByVal inTable As Boolean) As String()
        Return New DataLayout("x", type).LayoutManager(isMaster, inRecord, inTable).TabsList.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub TableGridSectionsAttributesAndDefaultColumn()
        Dim grid As DataLayout = LayoutDefinition.GetLayoutFromString(Definition).GetLayoutSection(SectionNameType.Repeater)
        Dim manager As BaseLayout = grid.LayoutManager(False, False, False)

        ' A table grid has header, repeater and totals sections; a panel has only Others.
        Assert.Equal({RowSectionType.Header, RowSectionType.Repeater, RowSectionType.Totals}, manager.RowSections)
        Assert.Equal({RowSectionType.Others}, New PanelLayout(grid).RowSections)
        ' Others has no header text.
        Assert.Equal("Column Headings", manager.GetSectionHeaderText(RowSectionType.Header))
        Assert.Equal("Totals", manager.GetSectionHeaderText(RowSectionType.Totals))
        Assert.Equal("", manager.GetSectionHeaderText(RowSectionType.Others))
        Assert.Equal("tch", manager.GetRowAttribute(RowSectionType.Header).Single().AttributeValue)
        Assert.Empty(manager.GetRowAttribute(RowSectionType.Repeater))
        ' The cell class depends on both the column and the row section, as the pairs below fix.
        Assert.Equal("thcnb", CellClass(manager, 3, RowSectionType.Header))
        Assert.Equal("thcwb", CellClass(manager, 4, RowSectionType.Header))
        Assert.Equal("thc", CellClass(manager, 5, RowSectionType.Header))
        Assert.Equal("ticnb", CellClass(manager, 2, RowSectionType.Repeater))
        Assert.Equal("ticwb", CellClass(manager, 3, RowSectionType.Repeater))
        Assert.Equal("ttc", CellClass(manager, 4, RowSectionType.Repeater))
        ' In the totals section the second attribute of column 0 is row, and of column 1 a right
        ' alignment; Others has no cell attributes.
        Assert.Equal("row", manager.GetCellAttribute(0, RowSectionType.Totals)(1).AttributeValue)
        Assert.Equal("text-align:right", manager.GetCellAttribute(1, RowSectionType.Totals)(1).AttributeValue)
        Assert.Empty(manager.GetCellAttribute(0, RowSectionType.Others))
        ' The label sits in the header's second cell, after a colspan of 2: column 3, index 2.
        Assert.Equal(2, manager.GetDefaultSelectedColumnIndex())
        ' A layout with no rows and a panel layout both default to column 0.
        Assert.Equal(0, New TableGridRegularLayout(New DataLayout()).GetDefaultSelectedColumnIndex())
        Assert.Equal(0, New PanelLayout(grid).GetDefaultSelectedColumnIndex())
        ' A cell with no value is passed over: spans 2 then 1, the record in the second cell, index 2.
        Dim noValue As ColumnControl = LayoutDefinition.CreateCell(Nothing)
        noValue.AddAttribute("colspan", "2")
        Dim repeater As New DataLayout("r", LayoutType.TableGridRegular) With {.Row = {New RowControl With {.Cell = {noValue, LayoutDefinition.CreateCell("GEN:Record")}}}}
        Assert.Equal(2, repeater.LayoutManager(False, False, False).GetDefaultSelectedColumnIndex())
    End Sub

    Private Shared Function CellClass(ByVal manager As BaseLayout, ByVal column As Integer, ByVal rowType As RowSectionType) As String
        Return AttributeType.GetAttributeValue(manager.GetCellAttribute(column, rowType), "class")
    End Function

    <Fact>
    Public Sub EveryManagerReadsItsOwnPrototype()
        ' Every LayoutType value yields a prototype of that same type.
        For Each type As LayoutType In [Enum].GetValues(GetType(LayoutType))
            Dim prototype As DataLayout = New DataLayout("x", type).LayoutManager(False, False, False).GetPrototype()
            Assert.Equal(type, prototype.Type)
        Next
        Dim grid As DataLayout = New DataLayout("g", LayoutType.TableGridScrolling).LayoutManager(False, False, False).GetPrototype()
        ' The scrolling grid prototype selects column 1 by default.
        Assert.Equal(1, grid.LayoutManager(False, False, False).GetDefaultSelectedColumnIndex())
        ' The root prototype's name depends on IsMaster.
        Assert.Equal("Master Page Root", New RootLayout(New DataLayout()) With {.IsMaster = True}.GetPrototype().Name)
        Assert.Equal("Standard Page Root", New RootLayout(New DataLayout()).GetPrototype().Name)
    End Sub

End Class
