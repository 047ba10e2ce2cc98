Imports System.IO
Imports Xunit

Public Class LayoutTests

    ''' <summary>
    ''' Builds a cell through LayoutDefinition.CreateCell and adds a colspan attribute only when the
    ''' span differs from 1, so a default cell carries no colspan attribute at all.
    ''' </summary>
    Private Shared Function Cell(ByVal value As String, Optional ByVal colspan As Integer = 1) As ColumnControl
        Dim result As ColumnControl = LayoutDefinition.CreateCell(value)
        If colspan <> 1 Then
            result.AddAttribute("colspan", colspan.ToString())
        End If
        Return result
    End Function

    ''' <summary>
    ''' Wraps the cells in a single row of a named section; the name is what the definition's
    ''' section lookups and the Names helper below work from.
    ''' </summary>
    Private Shared Function Section(ByVal name As String, ByVal ParamArray cells() As ColumnControl) As DataLayout
        Dim row As New RowControl
        row.Cell = cells
        Dim result As New DataLayout
        result.Name = name
        result.Row = New RowControl() {row}
        Return result
    End Function

    Private Shared Function DefinitionOf(ByVal ParamArray layouts() As DataLayout) As LayoutDefinition
        Dim result As New LayoutDefinition
        result.Layout = layouts
        Return result
    End Function

    ''' <summary>
    ''' Joins the section names in their array order, e.g. "Repeater,Button", so one string
    ''' comparison checks both which sections are present and their order.
    ''' </summary>
    Private Shared Function Names(ByVal layouts() As DataLayout) As String
        Return String.Join(",", Array.ConvertAll(layouts, Function(l) l.Name))
    End Function

    <Fact>
    Public Sub ReadsADefinitionFileAndWritesItBackAsXml()
        ' The prototype is read from the LayoutDefinition\Prototype folder beside the test
        ' assembly, so that file must be copied to the output directory.
        Dim prototype As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LayoutDefinition", "Prototype", "Record Panel.xml")
        Dim definition As LayoutDefinition = LayoutDefinition.GetFromXML(prototype)
        Assert.Equal("GEN:FieldValue", definition.Layout(0).Row(0).Cell(1).Value)
        Assert.DoesNotContain("TempString", definition.GetXMLstring())

        ' TempString is set before the round trip, and the test still expects the XML written to
        ' disk and read back to serialize to exactly the same text.
        definition.TempString = "edited"
        Dim copy As String = Path.GetTempFileName()
        File.WriteAllText(copy, definition.GetXMLstring())
        Assert.Equal(definition.GetXMLstring(), LayoutDefinition.GetFromXML(copy).GetXMLstring())
        File.Delete(copy)

        ' Once the copy is deleted, reading the same path is expected to raise
        ' FileNotFoundException.
        Assert.Throws(Of FileNotFoundException)(Function() LayoutDefinition.GetFromXML(copy))
    End Sub

    <Fact>
    Public Sub TablePanelFillsMissingSectionsAndStartsAtTheFirstDataBoundColumn()
        ' The definition has no AboveNonRepeater section and lists its sections in reverse, yet
        ' the grid is expected to give all three in Above, Repeater, Below order.
        Dim grid As GridLayout = DefinitionOf(Section("BelowNonRepeater", Cell("Total"), Cell("<gen:record/>")),
                                            Section("Repeater", Cell("Select", 2), Cell("<Gen:FieldValue/>"))).GetDataViewAreaForTableControl(True)
        Assert.Equal("AboveNonRepeater,Repeater,BelowNonRepeater", Names(grid.GetDataLayouts()))
        Dim header As ColumnControl() = grid.LayoutSections(0).Layout.Row(0).Cell
        ' Three header cells match the Repeater row's width: the "Select" cell spans 2 columns
        ' plus 1 for the field cell.
        Assert.Equal(3, header.Length)
        Assert.Equal("col", AttributeType.GetAttributeValue(header(0).CellAttributes, "scope"))
        ' The field tag sits in the second cell of the Repeater row; it is written
        ' "<Gen:FieldValue/>" in mixed case and the expected index is still 1.
        Assert.Equal(1, grid.DefaultSelectedColumnIndex)

        ' With the flag False and the tag written without angle brackets, the starting index stays
        ' 0.
        Assert.Equal(0, DefinitionOf(Section("Repeater", Cell("Select", 2), Cell("GEN:FieldValue"))).GetDataViewAreaForTableControl(False).DefaultSelectedColumnIndex)

        ' A definition with no sections still gets a BelowNonRepeater row of four cells and a
        ' starting index of 0.
        Dim empty As GridLayout = New LayoutDefinition().GetDataViewAreaForTableControl(True)
        Assert.Equal(4, empty.LayoutSections(2).Layout.Row(0).Cell.Length)
        Assert.Equal(0, empty.DefaultSelectedColumnIndex)
    End Sub

    <Fact>
    Public Sub EachPanelGivesItsSectionsWithTheirHeadersAndDefaults()
        Dim rowless As New DataLayout
        rowless.Name = "SearchandFilter"
        Dim definition As LayoutDefinition = DefinitionOf(rowless, Section("PageButtons", Cell("Next")))
        ' Each entry gives a panel, then the expected name, header text, default section class and
        ' default row class of its first section; "" stands for no value.
        Dim expected = {
            New Object() {New LayoutDefinition().GetDataViewAreaForTableControl(False), SectionNameType.AboveNonRepeater, "Column headings", "thc", "tch"},
            New Object() {definition.GetDataViewAreaForRecordControl(), SectionNameType.AboveNonRepeater, "Column headings", "dfv", ""},
            New Object() {definition.GetSearchAndFilter(), SectionNameType.SearchandFilter, "", "filbc", ""},
            New Object() {definition.GetButton(), SectionNameType.Button, "", "prbbc", ""},
            New Object() {definition.GetPageButtons(), SectionNameType.PageButtons, "PageButtons", "", ""},
            New Object() {definition.GetBlankPanel(), SectionNameType.EmptyPanel, "", "", ""}}
        For Each e As Object() In expected
            Dim section As LayoutSection = CType(e(0), GridLayout).LayoutSections(0)
            Assert.Equal(e(1), section.SectionName)
            Assert.Equal(e(2), section.SectionHeaderDisplayName)
            Assert.Equal(e(3), AttributeType.GetAttributeValue(section.GetClonedDefaultAttributes(), "class"))
            Assert.Equal(e(4), AttributeType.GetAttributeValue(section.GetClonedDefaultRowAttributes(), "class"))
        Next

        ' Assert.Same shows the panel holds the definition's own DataLayout object, so edits made
        ' through the grid change the definition directly.
        Assert.Same(rowless, definition.GetSearchAndFilter().GetDataLayouts()(0))
        Assert.Same(definition.Layout(1), definition.GetPageButtons().GetDataLayouts()(0))
        ' The definition has no Button section, so the Button panel's section comes back with no
        ' rows.
        Assert.Null(definition.GetButton().GetDataLayouts()(0).Row)
    End Sub

    <Fact>
    Public Sub EachGridTypeReadsItsPrototype()
        Dim expected = New Dictionary(Of GridType, String) From {
            {GridType.TableControlDataView, "AboveNonRepeater,Repeater,BelowNonRepeater"},
            {GridType.RecordControlDataView, "AboveNonRepeater"},
            {GridType.Button, "Button"},
            {GridType.SearchandFilter, "SearchandFilter"},
            {GridType.PageButton, "PageButtons"},
            {GridType.EmptyPanel, "EmptyPanel"}}
        ' The working directory is moved to the temp folder so the test only passes if prototypes
        ' are found from the assembly's base directory; Finally restores it for the other tests.
        Dim current As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Try
            ' Every GridType value is looked up in the table, so a value without an entry fails
            ' the test with KeyNotFoundException.
            For Each type As GridType In [Enum].GetValues(GetType(GridType))
                Assert.Equal(expected(type), Names(New GridLayout(type, Nothing).GetPrototype().Layout))
            Next
        Finally
            Directory.SetCurrentDirectory(current)
        End Try
    End Sub

    <Fact>
    Public Sub SavesTheEditsOfTheNamedSectionOrOfAllSections()
        Dim definition As LayoutDefinition = DefinitionOf(Section("Repeater", Cell("old")), Section("Button", Cell("Save")), Section("SearchandFilter", Cell("Find")))
        Dim edited As DataLayout() = {Section("Repeater", Cell("new")), Section("Button", Cell("Changed"))}

        ' Only the Repeater section of the edited array is applied; the edited Button is ignored,
        ' which is why "Save" survives on the next lines.
        definition.UpdateLayoutDefinition(edited, SectionNameType.Repeater)
        Assert.Equal("SearchandFilter,Button,Repeater", Names(definition.Layout))
        ' The edited DataLayout object is stored as is, and the expected order puts the applied
        ' Repeater after SearchandFilter and Button.
        Assert.Same(edited(0), definition.GetLayoutSection(SectionNameType.Repeater))
        Assert.Equal("Save", definition.GetLayoutSection(SectionNameType.Button).Row(0).Cell(0).Value)
        Assert.Null(definition.GetLayoutSection(SectionNameType.EmptyPanel))

        ' A Repeater whose only cell holds a single space is removed from the definition rather
        ' than stored.
        definition.UpdateLayoutDefinition({Section("Repeater", Cell(" "))}, SectionNameType.Repeater)
        Assert.Equal("SearchandFilter,Button", Names(definition.Layout))

        ' IsEquals compares section by section in order: the same sections swapped give False, and
        ' Nothing gives False.
        Assert.True(DataLayout.IsEquals(definition.Layout, {Section("SearchandFilter", Cell("Find")), Section("Button", Cell("Save"))}))
        Assert.False(DataLayout.IsEquals(definition.Layout, {Section("Button", Cell("Save")), Section("SearchandFilter", Cell("Find"))}))
        Assert.False(DataLayout.IsEquals(definition.Layout, Nothing))

        ' With no section name given, every edited section is applied; the SearchandFilter section
        ' that holds only a blank cell is dropped, leaving Button alone.
        definition.UpdateLayoutDefinition({Section("Button", Cell("Changed")), Section("SearchandFilter", Cell(" "))})
        Assert.Equal("Button", Names(definition.Layout))
        Assert.Equal("Changed", definition.Layout(0).Row(0).Cell(0).Value)
    End Sub

    <Fact>
    Public Sub EditsCellAndRowAttributes()
        Dim c As ColumnControl = Cell("x", 3)
        c.AddAttribute("rowspan", "two")
        c.AddAttribute("colspan", "5")
        c.UpdateAttribute("Colspan", "9")
        c.UpdateAttribute("class", "thc")
        ' The span stays 3, the value set by Cell, despite the later colspan calls; the
        ' non-numeric rowspan "two" reads as 1, and the ROWSPAN lookup in different case is
        ' expected to fail.
        Assert.Equal(3, c.CellSpan)
        Assert.Equal(1, c.RowSpan)
        Assert.Equal(3, c.CellAttributes.Length)
        Assert.False(c.HasAttribute("ROWSPAN"))

        ' The attribute edits below work on a clone's array, and the original's CellSpan is
        ' checked again afterwards to be still 3.
        Dim attributes As AttributeType() = c.Clone().CellAttributes
        AttributeType.AddOrUpdateAttribute(attributes, "COLSPAN", "2")
        AttributeType.AddOrUpdateAttribute(attributes, "class", "thc")
        AttributeType.RemoveAttribute(attributes, "RowSpan")
        Assert.Equal("COLSPAN,COLSPAN,class", String.Join(",", Array.ConvertAll(attributes, Function(a) a.Name)))
        Assert.Equal("2", AttributeType.GetAttributeValue(attributes, "colspan"))
        ' The stored "2" parses, so the fallback of 7 is not used.
        Assert.Equal(2, AttributeType.GetAttributeIntValue(attributes, "colspan", 7))
        Assert.True(AttributeType.HasAttribute(attributes, "Class"))
        Assert.Equal(3, c.CellSpan)

        Dim row As New RowControl
        row.AddAttribute("class", "tch")
        Assert.True(row.HasAttribute("class"))
        Assert.Equal("tch", row.Clone().RowAttributes(0).AttributeValue)
    End Sub

    <Fact>
    Public Sub MeasuresSectionsAndTheirCells()
        Dim tall As ColumnControl = Cell("a", 2)
        tall.AddAttribute("rowspan", "2")
        Dim layout As DataLayout = Section("Repeater", tall, Cell(""))
        Dim second As New RowControl
        second.Cell = {Cell("b")}
        layout.Row = {layout.Row(0), second, New RowControl}
        ' The rows hold 2, 1 and 0 cells, and the expected block count is 2.
        Assert.Equal(2, layout.GetNumOfBlockInRow())
        Assert.True(layout.HasRowAndCell())
        Assert.False(layout.HasNoEmptyCell())
        Assert.True(Section("Button", Cell(" "), Cell("")).HasNoEmptyCell())
        Assert.False(New DataLayout().HasRowAndCell())
        Assert.Equal(0, New DataLayout().GetNumOfBlockInRow())

        Dim definition As LayoutDefinition = DefinitionOf(layout, New DataLayout(), Section("Button", Cell("c")))
        ' Four cells in all, "a", "", "b" and "c": the section with no rows adds none.
        Assert.Equal(4, definition.GetAllCell().Count)
        ' The first Repeater row spans 3 columns, 2 for "a" plus 1 for the empty cell.
        Assert.Equal(3, definition.GetColumnSpanCount("Repeater"))

        Dim cellless As New DataLayout
        cellless.Name = "Repeater"
        cellless.Row = {New RowControl}
        Assert.True(cellless.HasNoEmptyCell())
        ' A Repeater row with no cells gives a four-cell header, as the empty definition's
        ' fallback row does.
        Assert.Equal(4, DefinitionOf(cellless).GetDataViewAreaForTableControl(True).LayoutSections(0).Layout.Row(0).Cell.Length)
    End Sub

End Class
