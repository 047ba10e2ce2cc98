' Describes a designer grid by its kind (GridType) and the layout sections that make it up, and
' picks the column to select first when auto scroll is requested. The constructor stores both
' inputs. Only for table grids with auto scroll does it scan the sections for the first cell
' holding a field, table or record marker; every other case selects column 0. GetPrototype maps
' the grid kind to a prototype layout file and loads it, while GetDataLayouts reduces the sections
' to their layouts.
Imports BaseClasses.Utils

Public Structure GridLayout
    Private _gridType As GridType
    Private _layoutSections() As LayoutSection
    Private _defaultSelectedColumnIndex As Integer

    Public Sub New(ByVal gridType As GridType, ByVal layoutSections() As LayoutSection, Optional ByVal shouldApplyAutoScroll As Boolean = False)
        _gridType = gridType
        _layoutSections = layoutSections

        If shouldApplyAutoScroll Then
            If gridType = Designer.GridType.TableControlDataView Then
                _defaultSelectedColumnIndex = GetDefaultSelectedColumnIndex(layoutSections)
            Else
                _defaultSelectedColumnIndex = 0
            End If
        Else
            _defaultSelectedColumnIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' For each section, finds the first row with a marker cell and takes the zero-based index of
    ''' the last column that cell spans, adding the colspans of the cells before it; the smallest
    ''' index over all sections wins. Example: colspans 2, 1, 3 with the marker in the third cell
    ''' give a cumulative span of 6, so the index is 5.
    ''' </summary>
    Private Function GetDefaultSelectedColumnIndex(ByVal layoutSections() As LayoutSection) As Integer
        ' Sentinel meaning no marker has been found yet; it is turned into 0 before returning.
        Dim defaultCellIndex As Integer = 999999

        If layoutSections IsNot Nothing Then
            For Each layoutSection As LayoutSection In layoutSections
                If layoutSection.Layout IsNot Nothing AndAlso layoutSection.Layout.Row IsNot Nothing Then
                    Dim hasValueRow As Boolean = False
                    For Each row As RowControl In layoutSection.Layout.Row
                        If row IsNot Nothing AndAlso row.Cell IsNot Nothing Then
                            Dim cumulativeCellsSpan As Integer = 0
                            For i As Integer = 0 To row.Cell.Length - 1
                                cumulativeCellsSpan += row.Cell(i).CellSpan

                                ' Markers can appear anywhere in the value. The value is
                                ' upper-cased with invariant rules, so letter case in the cell
                                ' text does not matter.
                                If row.Cell(i).Value IsNot Nothing AndAlso (StringUtils.InvariantUCase(row.Cell(i).Value).Contains("GEN:FIELDVALUE") OrElse StringUtils.InvariantUCase(row.Cell(i).Value).Contains("GEN:FIELDLABEL") OrElse StringUtils.InvariantUCase(row.Cell(i).Value).Contains("GEN:TABLE") OrElse StringUtils.InvariantUCase(row.Cell(i).Value).Contains("GEN:RECORD")) Then
                                    ' Check if cumulativeCellsSpan is less than the defaultCellIndex
                                    If (cumulativeCellsSpan - 1) < defaultCellIndex Then
                                        defaultCellIndex = cumulativeCellsSpan - 1
                                    End If

                                    hasValueRow = True
                                    Exit For
                                End If

                            Next

                        End If
                        ' Only the first row with a marker counts for each section; later rows in
                        ' that section are not scanned.
                        If hasValueRow = True Then
                            Exit For
                        End If
                    Next
                End If

            Next
        End If

        If defaultCellIndex = 999999 Then
            defaultCellIndex = 0
        End If

        Return defaultCellIndex
    End Function

    Public ReadOnly Property DefaultSelectedColumnIndex As Integer
        Get
            Return _defaultSelectedColumnIndex
        End Get
    End Property

    Public Function GetPrototype() As LayoutDefinition
        Dim prototypeFileName As String = ""
        Select Case _gridType
            Case Designer.GridType.Button
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Button.xml")
            Case Designer.GridType.TableControlDataView
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Table Panel.xml")
            Case Designer.GridType.RecordControlDataView
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Record Panel.xml")
            Case Designer.GridType.SearchandFilter
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Search and Filter.xml")
            Case Designer.GridType.PageButton
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Page Button.xml")
            Case Designer.GridType.EmptyPanel
                prototypeFileName = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Empty Panel.xml")
        End Select

        ' Each call loads the prototype file again through GetFromXML and keeps no copy.
        Return LayoutDefinition.GetFromXML(prototypeFileName)
    End Function

    Public ReadOnly Property LayoutSections() As LayoutSection()
        Get
            Return _layoutSections
        End Get
    End Property

    Public Function GetDataLayouts() As DataLayout()
        Dim result As New ArrayList
        If _layoutSections IsNot Nothing Then
            ' Keeps section order, with one layout entry per section.
            For Each section As LayoutSection In _layoutSections
                result.Add(section.Layout)
            Next
        End If

        Return CType(result.ToArray(GetType(DataLayout)), DataLayout())
    End Function

End Structure
