Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Cdf
Imports GalvaVik.Designer.Cdf.Generated
Imports ComponentDefinition = GalvaVik.Designer.Cdf.ComponentDefinition

''' <summary>
''' Every fact that edits a definition builds its own through BuildPage, so no edit carries over
''' into the next fact; facts that touch files keep them inside a TestFolder scoped by a Using
''' block.
''' </summary>
Public Class ComponentDefinitionTests

    ''' <summary>
    ''' Builds a group with Name and Type, and adds InsideControl only when one is passed; a group
    ''' without InsideControl is top-level, which is why GetInsideControls(Nothing) returns
    ''' Discount, OrdersTable and Subtotal.
    ''' </summary>
    Private Shared Function Group(ByVal name As String, ByVal type As String, Optional ByVal insideControl As String = Nothing) As ComponentAttributeGroup
        Dim attributes As New ComponentAttributeGroup(Nothing)
        attributes.CreateOrUpdateAttribute("Name", name)
        attributes.CreateOrUpdateAttribute("Type", type)
        If insideControl IsNot Nothing Then attributes.CreateOrUpdateAttribute("InsideControl", insideControl)
        Return attributes
    End Function

    ''' <summary>
    ''' Registers the group under its own Name attribute, so the key and the reported name always
    ''' agree; AddCompositor throws ArgumentException when the key is taken.
    ''' </summary>
    Private Shared Sub Add(ByVal cdf As ComponentDefinition, ByVal attributes As ComponentAttributeGroup)
        cdf.AddCompositor(attributes.Name, attributes)
    End Sub

    ''' <summary>A page with a table, its field, label, buttons and filter, and formula controls.</summary>
    Private Shared Function BuildPage() As ComponentDefinition
        ' The page's own attribute group; the self attributes and event bindings set here are what
        ' GetSelfAttribute and GetEventBindingsForSelf read back after a round trip.
        Dim self As New ComponentAttributeGroup(Nothing)
        self.CreateOrUpdateAttribute("Name", "Orders")
        self.CreateOrUpdateAttribute("Type", "Page")
        self.CreateOrUpdateAttribute("Layout", "Pages/Orders.html")
        self.CreateOrUpdateAttribute("ReadOnly", "False")
        self.eventBindings.Add(New EventBindingType With {.Producer = "SaveButton", .Consumer = "OrdersTable"})
        Dim cdf As New ComponentDefinition(self)

        ' Eleven compositors are added below: OrdersTable, Amount, AmountLabel, Caption,
        ' OtherSort, EditButton, AddButton, QuickAdd, AmountFilter, Discount and Subtotal, the
        ' count the facts check.
        Add(cdf, Group("OrdersTable", "Table"))
        Dim amount As ComponentAttributeGroup = Group("Amount", "FieldValue", "OrdersTable")
        amount.CreateOrUpdateAttribute("Field", "Amount")
        Add(cdf, amount)
        cdf.CreateOrUpdateFVEnumerations("Amount", New ArrayList From {"Low", "High"})
        Add(cdf, Group("AmountLabel", "FieldSort", "OrdersTable"))
        Add(cdf, Group("Caption", "Literal", "OrdersTable"))
        ' OtherTable is never added, yet GetFieldLabels("OtherTable") still finds OtherSort, so
        ' label lookups go by the InsideControl text alone.
        Add(cdf, Group("OtherSort", "FieldSort", "OtherTable"))
        Dim edit As ComponentAttributeGroup = Group("EditButton", "ImageButton", "OrdersTable")
        ' InsideItemTemplate True makes EditButton a row button; AddButton, lacking it, is a panel
        ' button of the same table.
        edit.CreateOrUpdateAttribute("InsideItemTemplate", "True")
        Add(cdf, edit)
        Add(cdf, Group("AddButton", "ImageButton", "OrdersTable"))
        Dim quickAdd As ComponentAttributeGroup = Group("QuickAdd", "ImageButton", "OrdersTable")
        ' ControlToUpdate is a passthrough property, and GetQuickAddButton matches it against the
        ' field name.
        quickAdd.AddOrModifyProperty("ControlToUpdate", "Amount", False)
        Add(cdf, quickAdd)
        Dim filter As ComponentAttributeGroup = Group("AmountFilter", "FieldFilter", "OrdersTable")
        filter.CreateOrUpdateAttribute("FieldDisplayStyle", "DropDown")
        ' GetFilter matches the table, the Field passthrough and the exact FilterOperator, so this
        ' filter answers to Amount with "=" only.
        filter.AddOrModifyProperty("InternalUse:Table", "Orders", False)
        filter.AddOrModifyProperty("Field", "Amount", False)
        filter.AddOrModifyProperty("FilterOperator", "=", "InlineHtmlEncoded")
        Add(cdf, filter)

        ' Discount reads Subtotal by formula; Subtotal reads the filter through a where clause.
        Dim discount As ComponentAttributeGroup = Group("Discount", "FieldValue")
        ' Discount depends on Subtotal through this formula, so SortCompByFormula must place
        ' Subtotal first.
        discount.AddOrModifyProperty("Formula", "=Page.Subtotal.Value * 0.1", False)
        Add(cdf, discount)
        Dim subtotal As ComponentAttributeGroup = Group("Subtotal", "FieldValue")
        ' Where clauses are keyed by clause index, each a Hashtable with flat dotted keys; after a
        ' round trip clause 0 still yields Formula under Operand.Type.
        subtotal.QueryDefinition = New ComponentDefinitionTypes.QueryDefinition
        subtotal.QueryDefinition.whereClauses.Add(0, New Hashtable From {
            {"Position", "1"}, {"Field", "Amount"}, {"Operand.Type", "Formula"}, {"Operand.Value", "=Page.AmountFilter.Text"}})
        Add(cdf, subtotal)
        ' The where clause operand above also names AmountFilter, and that is what orders Subtotal
        ' after the filter.
        cdf.setEventBindingsInCompositor("Subtotal", {New EventBindingType With {.Producer = "AmountFilter", .Consumer = "Subtotal"}})
        cdf.SetPageDefinition("<page/>", True)
        cdf.SetLayoutDefinition("<layout/>", True)
        Return cdf
    End Function

    <Fact>
    Public Sub DefinitionIsWrittenAndReadBackWhole()
        Using folder As New TestFolder
            Dim page As ComponentDefinition = BuildPage()
            Dim file As String = Path.Combine(folder.Path, "Pages", "Orders.xml")
            page.PrintToFile(file)
            ' The serialized in-memory page is the reference that each of the three read paths
            ' below must reproduce exactly.
            Dim expected As String = page.ToStrXml()

            Dim fromPath As New ComponentDefinition(file)
            Dim fromString As New ComponentDefinition()
            fromString.FromStrXml(expected)
            Dim fromBytes As New ComponentDefinition()
            ' FromXml returns an empty string when the read succeeds; a schema violation throws
            ' instead, as SchemaVersionAndFileChecks shows.
            Assert.Equal("", fromBytes.FromXml(IO.File.ReadAllBytes(file)))
            For Each read As ComponentDefinition In {fromPath, fromString, fromBytes}
                Assert.Equal(expected, read.ToStrXml())
            Next

            Assert.Equal("Page", fromPath.GetSelfAttribute("Type"))
            Assert.Equal(file, fromPath.GetCdfPath())
            Assert.Equal("<page/>", fromBytes.GetPageDefinition())
            Assert.Equal("<layout/>", fromBytes.GetLayoutDefinition())
            Assert.Equal({"Low", "High"}, fromBytes.GetFVEnumerations("Amount").ToArray())
            Assert.Equal("=", fromBytes.GetCompositorPassthroughAttribute("AmountFilter", "FilterOperator"))
            Assert.Equal("Formula", fromBytes.GetCompositor("Subtotal").QueryDefinition.whereClauses(0)("Operand.Type"))
            Assert.Equal("SaveButton", CType(fromBytes.GetEventBindingsForSelf()(0), EventBindingType).Producer)
            ' BuildPage sets no size attribute, and the size then reads as Large.
            Assert.Equal("Large", fromBytes.GetDeviceSize(fromBytes))
            Assert.Equal(11, fromBytes.GetCompositors().Length)

            ' Removing Discount from the clone leaves it in the original, so Clone does not share
            ' the compositor table; GetCompDefFromXMLStr parses the clone's text into a further
            ' definition holding the other ten.
            Dim copy As ComponentDefinition = fromPath.Clone()
            copy.RemoveCompositor("Discount")
            Assert.True(fromPath.IsCompositorExisting("Discount"))
            Assert.Equal(10, fromPath.GetCompDefFromXMLStr(copy.ToStrXml()).GetCompositors().Length)

            ' A where clause read without an operand is written back without one.
            Dim noOperand As String = Text.RegularExpressions.Regex.Replace(expected, "\s*<Operand>.*?</Operand>", "", Text.RegularExpressions.RegexOptions.Singleline)
            ' Singleline lets .*? cross the line breaks inside Operand, the lazy match stops at
            ' the first closing tag so each match takes one element, and \s* removes its
            ' indentation so the text still compares exactly with ToStrXml.
            Dim withoutOperand As New ComponentDefinition()
            withoutOperand.FromStrXml(noOperand)
            Assert.Equal(noOperand, withoutOperand.ToStrXml())
        End Using
    End Sub

    <Fact>
    Public Sub SchemaVersionAndFileChecks()
        Using folder As New TestFolder
            Dim page As ComponentDefinition = BuildPage()
            Dim good As String = Path.Combine(folder.Path, "good.xml")
            page.PrintToFile(good)
            ' An unknown Bogus element before Layout breaks the schema, and FromXml throws
            ' InvalidOperationException rather than returning a message.
            Dim broken As String = IO.File.ReadAllText(good).Replace("<Layout>", "<Bogus>x</Bogus><Layout>")
            Assert.Throws(Of InvalidOperationException)(Function() New ComponentDefinition().FromXml(Text.Encoding.UTF8.GetBytes(broken)))

            ' IsFileOK reports rather than throws: True for a written definition, False for
            ' non-XML text, for XML with another root and for a missing file.
            Assert.True(ComponentDefinition.IsFileOK(New FileInfo(good)))
            Assert.False(ComponentDefinition.IsFileOK(New FileInfo(folder.Write("bad.xml", "not xml"))))
            Assert.False(ComponentDefinition.IsFileOK(New FileInfo(folder.Write("other.xml", "<Other/>"))))
            Assert.False(ComponentDefinition.IsFileOK(New FileInfo(Path.Combine(folder.Path, "none.xml"))))
        End Using

        Dim cdf As ComponentDefinition = BuildPage()
        cdf.SetVersion(New Version(3, 1, 7, 22))
        Assert.Equal("3.1.7", cdf.GetVersionInString())
        Dim xml As String = cdf.ToStrXml()
        ' Reading into a definition that already holds these compositors throws on the first name.
        Assert.Throws(Of ArgumentException)(Sub() cdf.FromStrXml(xml))
        ' Each read below starts from a new definition, because FromStrXml adds compositors onto
        ' whatever the target already holds.
        cdf = New ComponentDefinition()
        cdf.FromStrXml(xml.Replace("<Version>3.1.7</Version>", "<Version>4.2</Version>"))
        ' Two-part text gains a zero build, so 4.2 reads as 4.2.0.
        Assert.Equal(New Version(4, 2, 0), cdf.GetVersion())
        cdf = New ComponentDefinition()
        cdf.FromStrXml(xml.Replace("<Version>3.1.7</Version>", "<Version>abc</Version>"))
        ' FromStrXml accepts text that is not a version; the ArgumentException appears only when
        ' GetVersion parses it.
        Assert.Throws(Of ArgumentException)(Function() cdf.GetVersion())
    End Sub

    <Fact>
    Public Sub CompositorLookUps()
        Dim cdf As ComponentDefinition = BuildPage()
        Assert.Equal({"OrdersTable"}, Names(cdf.GetPanels()))
        Assert.Equal({"OrdersTable"}, cdf.GetPanelNames().ToArray())
        Assert.Equal({"Amount"}, Names(cdf.GetFieldValues("OrdersTable")))
        Assert.Empty(cdf.GetFieldValues(""))
        Assert.Equal("Amount", cdf.GetFieldValue("OrdersTable", "Amount").Name)
        ' Both the FieldSort and the Literal in the table count as field labels, in the order they
        ' were added.
        Assert.Equal({"AmountLabel", "Caption"}, Names(cdf.GetFieldLabels("OrdersTable")))
        Assert.Equal({"OtherSort"}, Names(cdf.GetFieldLabels("OtherTable")))
        ' QuickAdd is also an ImageButton in the table without InsideItemTemplate, yet it is left
        ' out; its ControlToUpdate property is the only thing set on it that AddButton lacks.
        Assert.Equal({"AddButton"}, Names(cdf.GetPanelButtons("OrdersTable")))
        Assert.Equal({"EditButton"}, Names(cdf.GetRowButtons("OrdersTable")))
        Assert.Equal("QuickAdd", cdf.GetQuickAddButton("OrdersTable", "Amount").Name)
        ' A field that no quick-add button updates gives Nothing, not an exception, and so does an
        ' operator that matches no filter.
        Assert.Null(cdf.GetQuickAddButton("OrdersTable", "Missing"))
        Assert.Equal({"AmountFilter"}, Names(cdf.GetFilters("OrdersTable")))
        Assert.Equal("AmountFilter", cdf.GetFilter("OrdersTable", "Amount", "=").Name)
        Assert.Null(cdf.GetFilter("OrdersTable", "Amount", ">"))
        Assert.Single(cdf.GetAllFilters())
        Assert.Equal({"EditButton"}, Names(cdf.GetInsideControls("OrdersTable", True)))
        ' Top-level compositors come back in name order here, not in the order they were added.
        Assert.Equal({"Discount", "OrdersTable", "Subtotal"}, Names(cdf.GetInsideControls(Nothing)))
        Assert.Equal("OrdersTable", cdf.GetFirstTablePanel().Name)
        ' No compositor has the record panel type, so this is Nothing and HasRecordControl is
        ' False.
        Assert.Null(cdf.GetFirstRecordPanel())
        Assert.True(cdf.HasTableControl())
        Assert.False(cdf.HasRecordControl())
        ' Passthrough properties and attributes are separate stores: Field is a passthrough on the
        ' filter but an attribute on Amount.
        Assert.True(cdf.IsCompositorPassThroughAttributeExisting("AmountFilter", "Field"))
        Assert.True(cdf.IsCompositorAttributeExisting("Amount", "Field"))

        ' A compositor is kept only when every pair matches: the type alone would also take
        ' Discount and Subtotal, and the InsideControl pair leaves Amount.
        Dim pairs As New List(Of ComponentDefinitionTypes.NameValuePair) From {
            New ComponentDefinitionTypes.NameValuePair("Type", "FieldValue"), New ComponentDefinitionTypes.NameValuePair("InsideControl", "OrdersTable")}
        Assert.Equal({"Amount"}, Names(cdf.SelectCompositors(pairs)))
        ' A pair can match a passthrough property too; FilterOperator is never set as an
        ' attribute.
        Assert.Equal({"AmountFilter"}, Names(cdf.SelectCompositors({New ComponentDefinitionTypes.NameValuePair("FilterOperator", "=")})))
        Assert.Equal(11, cdf.SelectCompositors(Nothing).Count)

        ' Search buttons are the Buttons of the panel whose command is Search.
        For Each button In {Group("SearchButton", "Button", "OrdersTable"), Group("OtherSearch", "Button", "OtherTable"), Group("ClearButton", "Button", "OrdersTable")}
            ' ClearButton gets the Clear command so that GetSearchButtons can be seen to leave it
            ' out.
            button.AddOrModifyProperty("Button-CommandName", If(button.Name = "ClearButton", "Clear", "Search"), False)
            Add(cdf, button)
        Next
        ' OtherSearch belongs to another panel and ClearButton has the wrong command, leaving only
        ' SearchButton.
        Assert.Equal({"SearchButton"}, Names(cdf.GetSearchButtons("OrdersTable")))
    End Sub

    <Fact>
    Public Sub CompositorEditsAndTheirErrors()
        Dim cdf As ComponentDefinition = BuildPage()
        Assert.Throws(Of ArgumentException)(Sub() Add(cdf, Group("Amount", "FieldValue")))
        Assert.Throws(Of ArgumentException)(Sub() Add(cdf, Group("Self", "Page")))
        ' AddOrUpdateCompositor replaces the existing group where AddCompositor would throw, so
        ' Amount becomes a Label.
        cdf.AddOrUpdateCompositor("Amount", Group("Amount", "Label"))
        Assert.Equal("Label", cdf.GetCompositorAttribute("Amount", "Type"))

        ' The rename moves both the key and the group's Name.
        Assert.True(cdf.RenameCompositor("Discount", "Rebate"))
        Assert.False(cdf.IsCompositorExisting("Discount"))
        Assert.Equal("Rebate", cdf.GetCompositor("Rebate").Name)
        ' A name in use is refused, and both compositors stay as they were.
        Assert.Throws(Of ArgumentException)(Function() cdf.RenameCompositor("Rebate", "Subtotal"))
        Assert.Equal("Rebate", cdf.GetCompositor("Rebate").Name)
        Assert.Equal("Subtotal", cdf.GetCompositor("Subtotal").Name)
        cdf.CreateOrUpdateCompositorAttribute("Rebate", "CssClass", "a")
        Assert.True(cdf.UpdateCompositorAttribute("Rebate", "CssClass", "b"))
        ' An update does not create a missing attribute; it returns False.
        Assert.False(cdf.UpdateCompositorAttribute("Rebate", "Missing", "b"))
        Assert.Equal("b", cdf.GetCompositorAttribute("Rebate", "CssClass"))
        cdf.RemoveCompositorAttribute("Rebate", "CssClass")
        Assert.Null(cdf.GetCompositorAttribute("Rebate", "CssClass"))

        cdf.CreateOrUpdateCompositorPassthroughAttribute("Rebate", "Css", "a")
        ' With True the name matches regardless of case, so this updates the existing Css entry in
        ' place and keeps its spelling, which is why reading Css returns b.
        cdf.CreateOrUpdateCompositorPassthroughAttribute("Rebate", "css", "b", True)
        Assert.Equal("b", cdf.GetCompositorPassthroughAttribute("Rebate", "Css"))
        ' Without the flag the match is exact, so this adds a second entry, css, beside Css.
        cdf.CreateOrUpdateCompositorPassthroughAttribute("Rebate", "css", "c")
        cdf.CreateOrUpdateCompositorPassthroughAttribute("Rebate", "Width", "5", PassThroughValueType.InlineHtmlEncoded)
        Assert.Equal("c", cdf.GetCompositorPassthroughAttribute("Rebate", "css"))
        ' Exact-case removal of CSS matches neither entry.
        cdf.RemoveCompositorPassthroughAttribute("Rebate", "CSS")
        Assert.True(cdf.IsCompositorPassThroughAttributeExisting("Rebate", "css"))
        ' Case-insensitive removal takes only the first match, Css; the keys keep insertion order,
        ' and Formula remains from Discount because the rename kept its passthroughs.
        cdf.RemoveCompositorPassthroughAttribute("Rebate", "CSS", True)
        Assert.Equal({"Formula", "css", "Width"}, cdf.GetCompositor("Rebate").PassthroughList.Keys.Cast(Of String).ToArray())
        cdf.RemoveCompositorPassthroughAttributes("Rebate")
        Assert.False(cdf.IsCompositorPassThroughAttributeExisting("Rebate", "Width"))

        cdf.CreateOrUpdateFVEnumerations("Subtotal", New ArrayList From {"One"})
        ' A second call replaces the list instead of appending to it.
        cdf.CreateOrUpdateFVEnumerations("Subtotal", New ArrayList From {"Two"})
        Assert.Equal({"Two"}, cdf.GetFVEnumerations("Subtotal").ToArray())
        ' A compositor without enumerations gives Nothing, while a compositor that does not exist
        ' throws.
        Assert.Null(cdf.GetFVEnumerations("Rebate"))
        ' This replaces the SaveButton binding set in BuildPage, leaving exactly one.
        cdf.setEventBindingsInSelf({New EventBindingType With {.Producer = "P", .Consumer = "C"}})
        Assert.Equal("C", CType(cdf.GetEventBindingsForSelf().Cast(Of Object).Single(), EventBindingType).Consumer)
        cdf.CreateOrUpdateSelfAttribute("DisplayName", "Orders page")
        Assert.True(cdf.UpdateSelfAttribute("DisplayName", "All orders"))
        Assert.True(cdf.RemoveSelfAttribute("DisplayName"))
        Assert.False(cdf.IsSelfAttributeExisting("DisplayName"))

        Assert.True(cdf.RemoveCompositor("Rebate"))
        ' With True a missing compositor is reported by False or Nothing; without it each call
        ' below throws ArgumentException.
        Assert.False(cdf.RemoveCompositor("Rebate", True))
        Assert.Null(cdf.GetCompositor("Rebate", True))
        Assert.Throws(Of ArgumentException)(Function() cdf.RemoveCompositor("Rebate"))
        Assert.Throws(Of ArgumentException)(Function() cdf.GetCompositor("Rebate"))
        Assert.Throws(Of ArgumentException)(Function() cdf.GetCompositorAttribute("Rebate", "Type"))
        Assert.Throws(Of ArgumentException)(Function() cdf.UpdateCompositorAttribute("Rebate", "Type", "x"))
        Assert.Throws(Of ArgumentException)(Function() cdf.CreateOrUpdateCompositorPassthroughAttribute("Rebate", "a", "b"))
        Assert.Throws(Of ArgumentException)(Function() cdf.RenameCompositor("Rebate", "x"))
        Assert.Throws(Of ArgumentException)(Function() cdf.GetFVEnumerations("Rebate"))
        Assert.Throws(Of ArgumentException)(Function() cdf.setEventBindingsInCompositor("Rebate", New ArrayList))
    End Sub

    <Fact>
    Public Sub FormulaOrderPutsReadersAfterWhatTheyRead()
        Dim cdf As ComponentDefinition = BuildPage()
        ' RowTotal reads the row's Amount through OrdersTableRow.Search inside the item template,
        ' which ties it to the Amount field value.
        Dim rowTotal As ComponentAttributeGroup = Group("RowTotal", "FieldValue", "OrdersTable")
        rowTotal.CreateOrUpdateAttribute("InsideItemTemplate", "True")
        rowTotal.AddOrModifyProperty("Formula", "=OrdersTableRow.Search(""Amount"")", False)
        Add(cdf, rowTotal)
        ' CycleA and CycleB read each other, CycleB through DisplayFormula, so that property
        ' counts as a dependency too.
        Dim cycleA As ComponentAttributeGroup = Group("CycleA", "FieldValue")
        cycleA.AddOrModifyProperty("Formula", "=Page.CycleB.Value", False)
        Add(cdf, cycleA)
        Dim cycleB As ComponentAttributeGroup = Group("CycleB", "FieldValue")
        cycleB.AddOrModifyProperty("DisplayFormula", "=Page.CycleA.Value", False)
        Add(cdf, cycleB)

        ' Eleven from BuildPage plus RowTotal, CycleA and CycleB make fourteen.
        Dim order As List(Of String) = SortedNames(cdf)
        Assert.Equal(14, order.Count)
        Assert.True(order.IndexOf("Discount") > order.IndexOf("Subtotal"))
        Assert.True(order.IndexOf("Subtotal") > order.IndexOf("AmountFilter"))
        Assert.True(order.IndexOf("RowTotal") > order.IndexOf("Amount"))
        ' The cycle cannot be ordered, so both members go last, at positions 12 and 13, in the
        ' order they were added.
        Assert.Equal({"CycleA", "CycleB"}, order.Skip(12).ToArray())

        ' Sorting also writes reset lists onto what is read: AmountFilter lists Subtotal and then
        ' Discount, which reads it only through Subtotal, and Amount lists RowTotal.
        Assert.Equal("Subtotal,Discount", cdf.GetCompositorPassthroughAttribute("AmountFilter", "InternalUse:ControlsToResetAfterPostBack"))
        Assert.Equal("RowTotal", cdf.GetCompositorPassthroughAttribute("Amount", "InternalUse:ControlsToResetAfterPostBack"))
        ' A reader inside the item template also puts its name in the table's row-data-bind list;
        ' Discount, read by nothing, gets no list.
        Assert.Equal("RowTotal", cdf.GetCompositorPassthroughAttribute("OrdersTable", "InternalUse:ControlsToResetAfterRowDataBind"))
        Assert.False(cdf.IsCompositorPassThroughAttributeExisting("Discount", "InternalUse:ControlsToResetAfterPostBack"))

        ' A row search for a value that names no compositor sends its reader to the end.
        cdf = BuildPage()
        Dim status As ComponentAttributeGroup = Group("Status", "FieldValue", "OrdersTable")
        status.CreateOrUpdateAttribute("InsideItemTemplate", "True")
        status.AddOrModifyProperty("Formula", "=OrdersTableRow.Search(""Open"")", False)
        Add(cdf, status)
        ' Open names no compositor, and Status is still placed at the end.
        Assert.Equal("Status", SortedNames(cdf).Last())
    End Sub

    ''' <summary>
    ''' SortCompByFormula returns an XML document; ContainedComponent names in the designer
    ''' namespace are read in document order, which is the sorted order.
    ''' </summary>
    Private Shared Function SortedNames(ByVal cdf As ComponentDefinition) As List(Of String)
        Dim ns As New XmlNamespaceManager(New NameTable)
        ns.AddNamespace("d", "http://www.galvavik.com/designer")
        Dim order As New List(Of String)
        For Each node As XPathNavigator In cdf.SortCompByFormula().CreateNavigator().Select("//d:ContainedComponent/d:Name", ns)
            order.Add(node.Value)
        Next
        Return order
    End Function

    <Fact>
    Public Sub DefinitionCacheGivesOneInstancePerFileUntilItChanges()
        Using folder As New TestFolder
            Dim file As String = Path.Combine(folder.Path, "Orders.xml")
            BuildPage().PrintToFile(file)
            ' A fixed write time makes the later change a known one-minute step that the cache
            ' must notice.
            Dim stamp As New DateTime(2020, 1, 1, 12, 0, 0)
            IO.File.SetLastWriteTime(file, stamp)

            Dim first As ComponentDefinition = CacheUtilsCdf.GetComponentDefinition(file)
            Assert.Same(first, ComponentDefinitionCache.GetComponentDefinition(file, True))
            ' The file name is upper-cased while the folder keeps its spelling, and the same
            ' instance comes back, so the lookup ignores the name's case.
            Assert.Same(first, CacheUtilsCdf.GetComponentDefinition(file.ToUpperInvariant().Replace(folder.Path.ToUpperInvariant(), folder.Path)))

            ' A newer write time makes the cache read the file again into a new instance, which is
            ' then reused.
            IO.File.SetLastWriteTime(file, stamp.AddMinutes(1))
            Dim second As ComponentDefinition = CacheUtilsCdf.GetComponentDefinition(file)
            Assert.NotSame(first, second)
            Assert.Same(second, CacheUtilsCdf.GetComponentDefinition(file))

            CacheUtilsCdf.RemoveComponentDefinition(file)
            Assert.NotSame(second, CacheUtilsCdf.GetComponentDefinition(file))
            ' The cache is shared across facts, so it is emptied before the folder goes away.
            CacheUtilsCdf.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the given order, so the assertions check order as well as membership.
    ''' </summary>
    Private Shared Function Names(ByVal groups As IEnumerable) As String()
        Return groups.Cast(Of ComponentAttributeGroup)().Select(Function(g) g.Name).ToArray()
    End Function

End Class
