''' <summary>
''' Wraps one DataLayout with the display heading and the default HTML attributes that a designer
''' section uses. The constructor derives the heading from the layout's name. Initialize turns the
''' optional CSS class, style and scope into cell attributes and the row class into row attributes.
''' Callers get those defaults only as fresh copies made through the XML round trip of ColumnControl
''' or RowControl, so the stored arrays are not handed out.
''' </summary>
Public Structure LayoutSection
    Private _layout As DataLayout
    Private _headerName As String
    Private _defaultAttributes() As AttributeType
    Private _defaultRowAttributes() As AttributeType

    Public Sub New(ByVal layout As DataLayout, ByVal defaultCSSClass As String, Optional ByVal defaultStyle As String = "", Optional ByVal defaultScope As String = "", Optional ByVal defaultRowClass As String = "")
        Dim sectionHeaderName As String = ""
        ' Reads layout.Name, so a layout object is required. Names without a case here, such as
        ' EmptyPanel, keep an empty heading.
        Dim name As String = layout.Name
        If name = "SearchandFilter" Then
            sectionHeaderName = ""
        ElseIf name = "Button" Then
            sectionHeaderName = ""
        ElseIf name = "AboveNonRepeater" Then
            sectionHeaderName = "Column headings"
        ElseIf name = "Repeater" Then
            sectionHeaderName = "Table row"
        ElseIf name = "BelowNonRepeater" Then
            sectionHeaderName = "Totals"
        ElseIf name = "PageButtons" Then
            sectionHeaderName = "PageButtons"
        End If
        _layout = layout
        Initialize(sectionHeaderName, defaultCSSClass, defaultStyle, defaultScope, defaultRowClass)
    End Sub

    Private Sub Initialize(ByVal headerName As String, ByVal defaultCSSClass As String, ByVal defaultStyle As String, ByVal defaultScope As String, ByVal defaultRowClass As String)
        _headerName = headerName

        ' Attributes are added in class, style, scope order and only for non-empty inputs; both
        ' arrays end up non-null, possibly empty.
        Dim defaultAttributes As New ArrayList
        If defaultCSSClass <> "" Then
            Dim classAttribute As New AttributeType()
            classAttribute.Name = "class"
            classAttribute.AttributeValue = defaultCSSClass
            defaultAttributes.Add(classAttribute)
        End If
        If defaultStyle <> "" Then
            Dim styleAttribute As New AttributeType()
            styleAttribute.Name = "style"
            styleAttribute.AttributeValue = defaultStyle
            defaultAttributes.Add(styleAttribute)
        End If
        If defaultScope <> "" Then
            Dim scopeAttribute As New AttributeType()
            scopeAttribute.Name = "scope"
            scopeAttribute.AttributeValue = defaultScope
            defaultAttributes.Add(scopeAttribute)
        End If

        Dim defaultRowAttributes As New ArrayList
        If defaultRowClass <> "" Then
            Dim rowClassAttribute As New AttributeType()
            rowClassAttribute.Name = "class"
            rowClassAttribute.AttributeValue = defaultRowClass
            defaultRowAttributes.Add(rowClassAttribute)
        End If

        _defaultAttributes = CType(defaultAttributes.ToArray(GetType(AttributeType)), AttributeType())
        _defaultRowAttributes = CType(defaultRowAttributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public ReadOnly Property Layout() As DataLayout
        Get
            Return _layout
        End Get
    End Property

    Public Function GetClonedDefaultAttributes() As AttributeType()
        ' A throwaway ColumnControl supplies the XML clone, so edits to the returned array leave
        ' this section's defaults unchanged.
        Dim col As New ColumnControl
        col.CellAttributes = _defaultAttributes
        Return col.ClonnedAttributes
    End Function

    Public Function GetClonedDefaultRowAttributes() As AttributeType()
        ' Does the same for row defaults, using a throwaway RowControl.
        Dim row As New RowControl
        row.RowAttributes = _defaultRowAttributes
        Return row.ClonnedAttributes
    End Function

    Public ReadOnly Property SectionHeaderDisplayName() As String
        Get
            Return _headerName
        End Get
    End Property

    Public ReadOnly Property SectionName() As SectionNameType
        Get
            ' Enum.Parse requires the layout name to match a SectionNameType member and throws
            ' ArgumentException otherwise.
            Return CType([Enum].Parse(GetType(SectionNameType), _layout.Name), SectionNameType)
        End Get
    End Property

End Structure
