' Keeps a list of named DataLayout sections as one XML document and turns them into GridLayout
' objects for each kind of area. Each Get method collects the sections with one name, wraps them
' in LayoutSection objects with fixed class and style strings, and adds a generated placeholder
' when none qualify, so the grid is never empty. UpdateLayoutDefinition rebuilds the section list
' from edited layouts in a fixed order, and GetColumnSpanCount sizes the placeholders. Definitions
' are loaded from a file with GetFromXML and written back out through GetXMLstring.
Imports System.IO
Imports System.Xml.Serialization

'''<HistoryWizardFlag>
'Type=ByVal
'Name=LayoutDefinition
'History=NotStarted
'</HistoryWizardFlag>

<System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True), _
Serializable, _
System.ComponentModel.DesignerCategory("code"), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class LayoutDefinition

    Private layoutField() As DataLayout
    ''' <summary>
    ''' DefaultValue("") makes XmlSerializer leave the TempString element out whenever the value is
    ''' the empty string.
    ''' </summary>
    Private tempStringField As String = ""

    <System.Xml.Serialization.XmlElementAttribute("Layout")> _
    Public Property Layout() As DataLayout()
        Get
            Return Me.layoutField
        End Get
        Set(ByVal value As DataLayout())
            Me.layoutField = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue("")> _
    Public Property TempString() As String
        Get
            Return Me.tempStringField
        End Get
        Set(ByVal value As String)
            Me.tempStringField = value
        End Set
    End Property

    ''' <summary>
    ''' Serializes the whole definition, with every section, under the LayoutDefinition root
    ''' element.
    ''' </summary>
    Public Function GetXMLstring() As String
        Dim XMLLayoutSerializer As XmlSerializer
        Dim XMLLayoutSW As StringWriter
        Dim XMLstring As String

        XMLLayoutSerializer = New XmlSerializer(GetType(LayoutDefinition))
        XMLLayoutSW = New StringWriter()
        XMLLayoutSerializer.Serialize(XMLLayoutSW, Me)
        XMLstring = XMLLayoutSW.ToString
        XMLLayoutSW.Close()

        Return XMLstring
    End Function

    ''' <summary>
    ''' Every section named SearchandFilter is used, even one with no rows, unlike the Get methods
    ''' below that require rows.
    ''' </summary>
    Public Function GetSearchAndFilter() As GridLayout
        Dim section As LayoutSection
        Dim rList As New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "SearchandFilter" Then
                    section = New LayoutSection(c, "filbc", "", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        ' With no match, a name-only placeholder with Row Nothing stands in, so the GridLayout
        ' always gets at least one section.
        If rList.Count = 0 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("SearchandFilter"), "filbc", "", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        Dim result As New GridLayout(GridType.SearchandFilter, rlayout, False)
        Return result
    End Function

    ''' <summary>
    ''' Same pattern as GetSearchAndFilter, for sections named EmptyPanel, with no class or style
    ''' strings.
    ''' </summary>
    Public Function GetBlankPanel() As GridLayout
        Dim section As LayoutSection
        Dim rList As New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "EmptyPanel" Then
                    section = New LayoutSection(c, "", "", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        If rList.Count = 0 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("EmptyPanel"), "", "", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        Dim result As New GridLayout(GridType.EmptyPanel, rlayout, False)
        Return result

    End Function

    ''' <summary>
    ''' Matches the section by the enum member's name text, so a section's Name must spell the
    ''' member exactly. Returns the first match, and returns Nothing when there is no match or any
    ''' exception occurs.
    ''' </summary>
    Public Function GetLayoutSection(ByVal sectionName As SectionNameType) As DataLayout
        Try

            If sectionName.ToString Is Nothing OrElse sectionName.ToString.Trim = "" Then
                Return Nothing
            End If

            If Not Me.Layout Is Nothing Then
                For Each c As DataLayout In Me.Layout
                    If c.Name = sectionName.ToString Then
                        Return c
                    End If
                Next
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Always produces three kinds of section in this order: above, repeater, below. Each is either
    ''' the real sections or a placeholder with colspanCount empty cells.
    ''' </summary>
    Public Function GetDataViewAreaForTableControl(ByVal shouldApplyAutoScroll As Boolean) As GridLayout
        Dim rList As New ArrayList
        ' The width comes from the Repeater first row, then AboveNonRepeater, then
        ' BelowNonRepeater, and falls back to 4. Example: with no Repeater and an AboveNonRepeater
        ' first row of three cells with no colspan, placeholders get 3 cells.
        Dim colspanCount As Integer = GetColumnSpanCount("Repeater")
        If colspanCount = 0 Then
            colspanCount = GetColumnSpanCount("AboveNonRepeater")
        End If
        If colspanCount = 0 Then
            colspanCount = GetColumnSpanCount("BelowNonRepeater")
        End If
        If colspanCount = 0 Then
            colspanCount = 4
        End If
        Dim section As LayoutSection
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                ' Sections with no rows are skipped here, so an empty section is replaced by the
                ' placeholder below.
                If c.Name = "AboveNonRepeater" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "thc", "", "col", "tch")
                    rList.Add(section)
                End If
            Next
        End If
        ' The later checks on Count equal to 1 and 2 assume each name appears at most once in
        ' Layout, so the list holds exactly one item after this step.
        If rList.Count = 0 Then
            ' The placeholder cells get the same class string as the section, plus scope col.
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("AboveNonRepeater", colspanCount, "thc", "", "col"), "thc", "", "col", "tch")
            rList.Add(clayout)
        End If
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "Repeater" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "ttc", "white-space:nowrap;", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        ' A count of 1 means no Repeater section with rows was found after the single above
        ' section.
        If rList.Count = 1 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("Repeater", colspanCount, "ttc", "white-space:nowrap;", ""), "ttc", "white-space:nowrap;", "", "")
            rList.Add(clayout)
        End If
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "BelowNonRepeater" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "ttc", "text-align:right;", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        ' A count of 2 means no qualifying BelowNonRepeater section was found.
        If rList.Count = 2 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("BelowNonRepeater", colspanCount, "ttc", "text-align:right;", ""), "ttc", "text-align:right;", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        ' Only this grid passes the caller's auto-scroll flag; the other Get methods pass False.
        Dim result As New GridLayout(GridType.TableControlDataView, rlayout, shouldApplyAutoScroll)
        Return result

    End Function

    ''' <summary>
    ''' Uses only AboveNonRepeater sections that have rows. The fallback here is name-only with no
    ''' rows, unlike the sized placeholder in the table-control view.
    ''' </summary>
    Public Function GetDataViewAreaForRecordControl() As GridLayout
        Dim section As LayoutSection
        Dim rList As New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "AboveNonRepeater" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "dfv", "", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        If rList.Count = 0 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("AboveNonRepeater"), "dfv", "", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        Dim result As New GridLayout(GridType.RecordControlDataView, rlayout, False)
        Return result
    End Function
    ''' <summary>
    ''' Takes Button sections with rows; if there are none, a name-only placeholder is used.
    ''' </summary>
    Public Function GetButton() As GridLayout
        Dim section As LayoutSection
        Dim rList As New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "Button" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "prbbc", "", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        If rList.Count = 0 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("Button"), "prbbc", "", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        Dim result As New GridLayout(GridType.Button, rlayout, False)
        Return result
    End Function
    ''' <summary>
    ''' Takes PageButtons sections with rows, without class strings; if there are none, a name-only
    ''' placeholder is used.
    ''' </summary>
    Public Function GetPageButtons() As GridLayout
        Dim section As LayoutSection
        Dim rList As New ArrayList
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "PageButtons" AndAlso Not c.Row Is Nothing AndAlso c.Row.Length > 0 Then
                    section = New LayoutSection(c, "", "", "", "")
                    rList.Add(section)
                End If
            Next
        End If
        If rList.Count = 0 Then
            Dim clayout As LayoutSection = New LayoutSection(GetEmptyLayout("PageButtons"), "", "", "", "")
            rList.Add(clayout)
        End If
        Dim rlayout() As LayoutSection = DirectCast(rList.ToArray(GetType(LayoutSection)), LayoutSection())
        Dim result As New GridLayout(GridType.PageButton, rlayout, False)
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds Layout from seven known section names. For each name in scope (all names when
    ''' sectionName is Nothing, otherwise only that one), the sections with that name in newLayouts
    ''' replace the old ones; names out of scope, or missing from newLayouts, keep their old
    ''' sections. Example: Layout holds Button b1 and Repeater r1, and the call passes an all-blank
    ''' Repeater r2 with sectionName Repeater. The result is only b1: r2 is dropped as blank, and r1
    ''' is not restored.
    ''' </summary>
    Public Sub UpdateLayoutDefinition(ByVal newLayouts() As DataLayout, Optional ByVal sectionName As SectionNameType? = Nothing)
        Dim rList As New ArrayList
        Dim hasSearchAndFilter As Boolean = False
        Dim hasButton As Boolean = False
        Dim hasAboveNonRepeater As Boolean = False
        Dim hasRepeater As Boolean = False
        Dim hasBelowNonRepeater As Boolean = False
        Dim hasEmptyPanel As Boolean = False
        Dim hasPageButtons As Boolean = False
        ' When sectionName is Nothing, the lifted comparison yields Nothing, which If treats as
        ' False, so the IsNothing test selects every section. newLayouts must not be Nothing
        ' whenever a loop over it runs.
        If sectionName = SectionNameType.SearchandFilter OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "SearchandFilter" Then
                    ' An all-blank section is dropped, but the flag is still set, so the old
                    ' section of that name is not carried over and the section is effectively
                    ' cleared.
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasSearchAndFilter = True
                End If
            Next
        End If
        ' Old sections are carried over only when newLayouts supplied none of this name or the
        ' name was out of scope.
        If hasSearchAndFilter = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "SearchandFilter" Then
                    rList.Add(c)
                End If
            Next
        End If
        If sectionName = SectionNameType.Button OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "Button" Then
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasButton = True
                End If
            Next
        End If
        If hasButton = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "Button" Then
                    rList.Add(c)
                End If
            Next
        End If
        If sectionName = SectionNameType.AboveNonRepeater OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "AboveNonRepeater" Then
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasAboveNonRepeater = True
                End If
            Next
        End If
        If hasAboveNonRepeater = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "AboveNonRepeater" Then
                    rList.Add(c)
                End If
            Next
        End If
        If sectionName = SectionNameType.Repeater OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "Repeater" Then
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasRepeater = True
                End If
            Next
        End If
        If hasRepeater = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "Repeater" Then
                    rList.Add(c)
                End If
            Next
        End If
        If sectionName = SectionNameType.BelowNonRepeater OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "BelowNonRepeater" Then
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasBelowNonRepeater = True
                End If
            Next
        End If
        If hasBelowNonRepeater = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "BelowNonRepeater" Then
                    rList.Add(c)
                End If
            Next
        End If
        If sectionName = SectionNameType.PageButtons OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "PageButtons" Then
                    If Not c.HasNoEmptyCell() Then
                        rList.Add(c)
                    End If
                    hasPageButtons = True
                End If
            Next
        End If
        If hasPageButtons = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "PageButtons" Then
                    rList.Add(c)
                End If
            Next
        End If
        ' EmptyPanel sections are kept even when every cell is blank, unlike the other six names.
        If sectionName = SectionNameType.EmptyPanel OrElse IsNothing(sectionName) Then
            For Each c As DataLayout In newLayouts
                If c.Name = "EmptyPanel" Then
                    rList.Add(c)
                    hasEmptyPanel = True
                End If
            Next
        End If
        If hasEmptyPanel = False AndAlso Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = "EmptyPanel" Then
                    rList.Add(c)
                End If
            Next
        End If

        ' The result is always ordered SearchandFilter, Button, AboveNonRepeater, Repeater,
        ' BelowNonRepeater, PageButtons, EmptyPanel. Sections with any other name are dropped.
        Me.Layout = DirectCast(rList.ToArray(GetType(DataLayout)), DataLayout())
    End Sub

    ''' <summary>
    ''' Builds a one-row placeholder of colsize cells with empty values, each carrying the given
    ''' class, style and scope attributes.
    ''' </summary>
    Private Function GetEmptyLayout(ByVal sectionName As String, ByVal colsize As Integer, ByVal cssClass As String, Optional ByVal style As String = "", Optional ByVal scope As String = "") As DataLayout
        Dim clayout As New DataLayout
        clayout.Name = sectionName
        Dim c As New RowControl
        ' ReDim takes an upper bound, so colsize cells are created; a colsize of 0 gives an empty
        ' Cell array.
        ReDim c.Cell(colsize - 1)
        Dim rowList(0) As RowControl
        rowList(0) = c

        clayout.Row = rowList

        Dim i As Integer
        For i = 0 To c.Cell.Length - 1
            c.Cell(i) = New ColumnControl
            c.Cell(i).Value = ""
            Dim list As New ArrayList
            ' An attribute is added only when its string is non-empty, so a cell can end up with
            ' an empty CellAttributes array. The order is always class, style, scope.
            If Not cssClass = "" Then
                Dim x As New AttributeType
                x.Name = "class"
                x.AttributeValue = cssClass
                list.Add(x)
            End If
            If Not style = "" Then
                Dim x As New AttributeType
                x.Name = "style"
                x.AttributeValue = style
                list.Add(x)
            End If
            If Not scope = "" Then
                Dim x As New AttributeType
                x.Name = "scope"
                x.AttributeValue = scope
                list.Add(x)
            End If
            c.Cell(i).CellAttributes = DirectCast(list.ToArray(GetType(AttributeType)), AttributeType())
        Next
        Return clayout
    End Function

    ''' <summary>
    ''' A name-only section whose Row stays Nothing; the GridLayout builders accept this as a
    ''' section with no rows.
    ''' </summary>
    Private Function GetEmptyLayout(ByVal sectionName As String) As DataLayout
        Dim clayout As New DataLayout
        clayout.Name = sectionName
        Return clayout
    End Function

    ''' <summary>
    ''' Sums the colspans of the first row of the first section with this name that has rows,
    ''' passing 1 as the fallback for each cell. Example: cells with colspan 2, 1 and 1 give 4.
    ''' Returns 0 when no such section exists, because the Integer default is returned on falling
    ''' through.
    ''' </summary>
    Public Function GetColumnSpanCount(ByVal layoutName As String) As Integer
        Dim counter As Integer = 0
        If Not Me.Layout Is Nothing Then
            For Each c As DataLayout In Me.Layout
                If c.Name = layoutName Then
                    Dim rclist() As RowControl = c.Row
                    If Not rclist Is Nothing AndAlso rclist.Length > 0 Then
                        ' A matching section whose first row has no Cell array stops the search
                        ' with 0, even if later sections of that name have cells.
                        If rclist(0).Cell Is Nothing Then Return 0
                        For i As Integer = 0 To rclist(0).Cell.Length - 1
                            counter = counter + AttributeType.GetAttributeIntValue(rclist(0).Cell(i).CellAttributes, "colspan", 1)
                        Next
                        Return counter
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Flattens every cell of every row of every section into one list, in document order. Rows
    ''' whose Cell is Nothing add nothing.
    ''' </summary>
    Public Function GetAllCell() As ArrayList
        Dim result As New ArrayList
        If Me.Layout IsNot Nothing Then
            For Each layoutItem As DataLayout In Me.Layout
                Dim rcs As RowControl() = layoutItem.Row
                If rcs IsNot Nothing Then
                    For Each rc As RowControl In rcs
                        Dim cc As ColumnControl() = rc.Cell
                        If cc IsNot Nothing Then
                            result.AddRange(cc)
                        End If
                    Next
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Deserializes a whole definition from the file at path. Exceptions from reading or parsing
    ''' reach the caller.
    ''' </summary>
    Public Shared Function GetFromXML(ByVal path As String) As LayoutDefinition
        Dim myFileStream As StreamReader
        Dim XMLlayoutserializer As XmlSerializer
        'XMLlayout serialization
        XMLlayoutserializer = New XmlSerializer(GetType(LayoutDefinition))
        ' The reader is opened before the Try block, so a bad path throws here. After it opens,
        ' Finally closes it even when deserialization fails.
        myFileStream = New StreamReader(path)
        Dim definition As LayoutDefinition
        Try
            definition = DirectCast(XMLlayoutserializer.Deserialize(myFileStream), LayoutDefinition)
        Finally
            myFileStream.Close()
        End Try

        Return definition
    End Function

    ''' <summary>
    ''' Builds a cell with only its value set; no attributes are assigned.
    ''' </summary>
    Public Shared Function CreateCell(ByVal CellValue As String) As ColumnControl
        Dim cell As New ColumnControl()
        cell.Value = CellValue
        Return cell
    End Function
End Class
