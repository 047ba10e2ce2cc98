' Holds one named layout section as rows of cells, which XmlSerializer maps to Row elements and a
' Name attribute, plus helpers that inspect that grid. Two section arrays are equal when each
' pair's serialized XML matches, so GetXMLString decides equality. The other helpers take the grid
' width from the first row and walk every cell to check for blank values or to total the
' span-weighted area.
Imports System.IO
Imports System.Xml.Serialization

'''<HistoryWizardFlag>
'Type=ByVal
'Name=DataLayout
'History=NotStarted
'</HistoryWizardFlag>

<Serializable()> _
<System.ComponentModel.DesignerCategory("code")> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class DataLayout

    Private rowField() As RowControl

    Private nameField As String

    <System.Xml.Serialization.XmlElementAttribute("Row")> _
    Public Property Row() As RowControl()
        Get
            Return Me.rowField
        End Get
        Set(ByVal value As RowControl())
            Me.rowField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when either array is Nothing or the lengths differ, and True for two empty
    ''' arrays. Elements are compared by index, so the same sections in another order are unequal.
    ''' </summary>
    Public Shared Function IsEquals(ByVal obj1() As DataLayout, ByVal obj2() As DataLayout) As Boolean
        If (Not obj1 Is Nothing) AndAlso (Not obj2 Is Nothing) Then
            If obj1.Length = obj2.Length Then
                For i As Integer = 0 To obj1.Length - 1
                    If obj1(i).GetXMLString <> obj2(i).GetXMLString Then
                        Return False
                    End If
                Next
                Return True
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Serializes only this section, with a new XmlSerializer writing into an in-memory
    ''' StringWriter.
    ''' </summary>
    Public Function GetXMLString()

        Dim XMLLayoutSerializer As XmlSerializer
        Dim XMLLayoutSW As StringWriter
        Dim XMLstring As String

        XMLLayoutSerializer = New XmlSerializer(GetType(DataLayout))
        XMLLayoutSW = New StringWriter()
        XMLLayoutSerializer.Serialize(XMLLayoutSW, Me)
        XMLstring = XMLLayoutSW.ToString
        XMLLayoutSW.Close()

        Return XMLstring

    End Function

    ''' <summary>
    ''' Returns True when there are no rows or every cell value is blank after trimming. Rows whose
    ''' Cell is Nothing are skipped, and the first non-blank value returns False.
    ''' </summary>
    Public Function HasNoEmptyCell() As Boolean
        If Me.Row Is Nothing OrElse Me.Row.Length = 0 Then
            Return True
        End If
        For Each rcontrol As RowControl In Me.Row
            If rcontrol.Cell Is Nothing Then Continue For
            For Each ccontrol As ColumnControl In rcontrol.Cell
                If Not ccontrol.Value.Trim = "" Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' If the first row is missing or has no cells, control reaches End Function and the Boolean
    ''' default False is returned. Later rows are never checked.
    ''' </summary>
    Public Function HasRowAndCell() As Boolean
        If Not Me.Row Is Nothing AndAlso Me.Row.Length > 0 Then
            If Not Me.Row(0).Cell Is Nothing AndAlso Me.Row(0).Cell.Length > 0 Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Divides the span-weighted area by the first row's width. Example: first-row cells with
    ''' colspan 2 and 1 give width 3, and a total area of 7 gives 7/3, which CInt rounds to 2. CInt
    ''' rounds halves to even, so 4.5 becomes 4.
    ''' </summary>
    Public Function GetNumOfBlockInRow() As Integer
        If Me.Row Is Nothing OrElse Me.Row.Length = 0 OrElse Me.Row(0).Cell Is Nothing OrElse Me.Row(0).Cell.Length = 0 Then
            Return 0
        End If



        Dim maxColSpan As Integer = 0
        For Each cc As ColumnControl In Me.Row(0).Cell
            maxColSpan += AttributeType.GetAttributeIntValue(cc.CellAttributes, "colspan", 1)
        Next

        Dim sumCellArea As Integer = 0

        For Each rc As RowControl In Me.Row
            If rc.Cell Is Nothing Then Continue For
            For Each cc As ColumnControl In rc.Cell
                Dim colSpan As Integer = 1
                Dim rowSpan As Integer = 1
                If cc.HasAttribute("colspan") Then
                    colSpan = AttributeType.GetAttributeIntValue(cc.CellAttributes, "colspan", 1)
                End If

                If cc.HasAttribute("rowspan") Then
                    rowSpan = AttributeType.GetAttributeIntValue(cc.CellAttributes, "rowspan", 1)
                End If
                sumCellArea += colSpan * rowSpan
            Next
        Next
        Dim result As Integer = CInt(sumCellArea / maxColSpan)
        Return result
    End Function
End Class
