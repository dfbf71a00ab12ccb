Imports GalvaVik.Designer

Public Class OptionGroupTests

    ''' <summary>
    ''' Builds an option whose default is always "d" and whose data type is always "String", so the
    ''' options in a tree differ only in the name and value each test passes in.
    ''' </summary>
    Private Shared Function MakeOption(ByVal name As String, ByVal value As String) As [Option]
        Return New [Option] With {.name = name, .value = value, .defaultvalue = "d", .datatype = "String"}
    End Function

    ''' <summary>
    ''' Fixture shared by all three tests. The root "Application" has feature "Core" and two
    ''' options: option(0) is Theme, with a two-item value list whose second item has feature
    ''' "Themes", and option(1) is Title with value "Orders". Its one child group, "Paging", holds
    ''' PageSize with a 1–50 range whose min and max flags are both set. The tests address these
    ''' members by index.
    ''' </summary>
    Private Shared Function MakeTree() As OptionGroup
        Dim listOption As [Option] = MakeOption("Theme", "Blue")
        listOption.valuedescriptor = New ValueDescriptor With {.Item = New ValueList With {.optionitem = {
            New OptnListItem With {.value = "Blue", .displayname = "Blue theme"},
            New OptnListItem With {.value = "Red", .feature = "Themes"}}}}
        Dim rangeOption As [Option] = MakeOption("PageSize", "10")
        rangeOption.valuedescriptor = New ValueDescriptor With {.Item = New ValueRange With {.min = 1, .minSpecified = True, .max = 50, .maxSpecified = True}}
        Dim inner As New OptionGroup With {.name = "Paging", .displayorder = "2", .[option] = {rangeOption}}
        Return New OptionGroup With {.name = "Application", .feature = "Core", .[option] = {listOption, MakeOption("Title", "Orders")}, .optiongroup = {inner}}
    End Function

    <Fact>
    Public Sub OptionTreeRoundTripsThroughXml()
        Dim xml As String = OptionGroup.SaveToXMLstring(MakeTree())
        Dim back As OptionGroup = OptionGroup.GetFromString(xml)

        ' Compares the serialized text rather than the objects. Writing, reading back and writing
        ' again must give the same string, so any field the reader drops or changes shows up as a
        ' difference here.
        Assert.Equal(xml, OptionGroup.SaveToXMLstring(back))
        Assert.Equal("Core", back.feature)
        Dim items() As OptnListItem = CType(back.[option](0).valuedescriptor.Item, ValueList).optionitem
        Assert.Equal({"Blue", "Red"}, items.Select(Function(i) i.value).ToArray())
        Assert.Equal("Themes", OptnListItem.GetFromString(OptnListItem.SaveToXMLstring(items(1))).feature)
        Dim range As ValueRange = CType(back.optiongroup(0).[option](0).valuedescriptor.Item, ValueRange)
        Assert.Equal(50.0, range.max)
        Assert.True(range.minSpecified)
        Assert.Equal("Orders", [Option].GetFromString([Option].SaveToXMLstring(back.[option](1))).value)
        ' The element name here is lower case and reading it throws. The later test reads
        ' "<OptionGroup .../>" without error, so the reader matches the element name by case.
        Assert.ThrowsAny(Of Exception)(Function() OptionGroup.GetFromString("<optiongroup name=""x""/>"))
    End Sub

    <Fact>
    Public Sub ClonesShareNothing()
        Dim tree As OptionGroup = MakeTree()
        Dim copy As OptionGroup = tree.Clone()
        ' Each edit goes through the copy at a different depth: an option, a sub-group and a
        ' value-list item. The original must keep all three values, so Clone has to copy down to
        ' the list items.
        copy.[option](0).value = "Red"
        copy.optiongroup(0).name = "Other"
        CType(copy.[option](0).valuedescriptor.Item, ValueList).optionitem(0).value = "Green"
        Assert.Equal("Blue", tree.[option](0).value)
        Assert.Equal("Paging", tree.optiongroup(0).name)
        Assert.Equal("Blue", tree.[option](0).Clone().value)
        Assert.Equal("Blue", CType(tree.[option](0).valuedescriptor.Item, ValueList).optionitem(0).Clone().value)
    End Sub

    <Fact>
    Public Sub MovingAnOptionOrGroupReplacesASameNamedTargetInPlace()
        Dim source As OptionGroup = MakeTree()
        Dim target As New OptionGroup With {.name = "Target", .[option] = {MakeOption("Title", "Old"), MakeOption("Other", "x")}, .optiongroup = {}}
        Dim title As [Option] = source.[option](1)

        ' The target already holds an option named "Title". The moved option takes that slot at
        ' index 0 instead of being appended, and it leaves the source. The stored entry is another
        ' object (NotSame) but carries the source's value, "Orders".
        [Option].MoveOption(source, target, title)
        Assert.Equal({"Theme"}, source.[option].Select(Function(o) o.name).ToArray())
        Assert.Equal({"Title", "Other"}, target.[option].Select(Function(o) o.name).ToArray())
        Assert.Equal("Orders", target.[option](0).value)
        Assert.NotSame(title, target.[option](0))

        ' The target has no option named "Theme", so the moved option is appended at the end, and
        ' the source is left with an empty array.
        [Option].MoveOption(source, target, source.[option](0))
        Assert.Empty(source.[option])
        Assert.Equal("Theme", target.[option].Last().name)

        ' Source and target are the same group here. The order goes from Title, Other, Theme to
        ' Other, Theme, Title: the option is removed and then appended at the end.
        [Option].MoveOption(target, target, target.[option](0))
        Assert.Equal({"Other", "Theme", "Title"}, target.[option].Select(Function(o) o.name).ToArray())

        Dim paging As OptionGroup = source.optiongroup(0)
        OptionGroup.MoveOptionGroup(source, target, paging)
        Assert.Empty(source.optiongroup)
        Assert.Equal("Paging", target.optiongroup.Single().name)
        paging.displayorder = "9"
        ' Nothing is accepted as the source. The group is already in the target under the same
        ' name, so it is replaced rather than added twice, and the single entry shows the
        ' displayorder "9" set just before the call.
        OptionGroup.MoveOptionGroup(Nothing, target, paging)
        Assert.Equal("9", target.optiongroup.Single().displayorder)

        ' A group read without options or sub-groups takes the moved child as its only one.
        Dim bare As OptionGroup = OptionGroup.GetFromString("<OptionGroup name=""Bare"" />")
        OptionGroup.MoveOptionGroup(target, bare, paging)
        Assert.Empty(target.optiongroup)
        Assert.Equal("9", bare.optiongroup.Single().displayorder)
        ' title is the original object, not the copy stored in the target, yet "Title" still
        ' leaves the target. Removal from the source therefore goes by name, not by reference.
        [Option].MoveOption(target, bare, title)
        Assert.Equal({"Other", "Theme"}, target.[option].Select(Function(o) o.name).ToArray())
        ' The source was read with no options, so nothing is removed from it. The target already
        ' has "Title", so it is replaced and the target still ends with exactly one option.
        [Option].MoveOption(OptionGroup.GetFromString("<OptionGroup />"), bare, title)
        Assert.Equal("Orders", bare.[option].Single().value)
    End Sub

End Class
