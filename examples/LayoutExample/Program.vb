Imports System.Windows.Forms
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CustomDataGrid
Imports GalvaVik.DesignerUI

' Loads the layout definition file named on the command line, shows its table panel, drops a
' field on the table row as the designer's grid would, saves the grid's layouts and prints the
' definition's XML.
Module Program

    ''' <summary>
    ''' A fixed drag source for the Orders.OrderDate field; CanDrop accepts it only on the Repeater
    ''' section.
    ''' </summary>
    Private Class FieldItem
        Implements IDragNDropObject

        Public ReadOnly Property Names As String() = {"OrderDate"} Implements IDragNDropObject.Names
        Public ReadOnly Property ObjectType As String = "Field" Implements IDragNDropObject.ObjectType
        Public ReadOnly Property GetGenTagPrototype As String = "<GEN:FieldValue NAME=""OrderDate""/>" Implements IDragNDropObject.GetGenTagPrototype
        Public ReadOnly Property TableName As String = "Orders" Implements IDragNDropObject.TableName
        Public ReadOnly Property FieldName As String = "OrderDate" Implements IDragNDropObject.FieldName
        Public ReadOnly Property Payload As Object Implements IDragNDropObject.Payload

        Public Function CanDrop(ByVal SectionName As SectionNameType) As Boolean Implements IDragNDropObject.CanDrop
            Return SectionName = SectionNameType.Repeater
        End Function
    End Class

    Sub Main(ByVal args() As String)
        ' The first argument is required; without it args(0) throws IndexOutOfRangeException.
        Dim definition As LayoutDefinition = LayoutDefinition.GetFromXML(args(0))
        Dim grid As GridLayout = definition.GetDataViewAreaForTableControl(True)
        For Each section As LayoutSection In grid.LayoutSections
            Console.WriteLine(section.SectionName.ToString() & " (" & section.SectionHeaderDisplayName & ")")
            For Each row As RowControl In section.Layout.Row
                For Each cell As ColumnControl In row.Cell
                    Console.WriteLine("  [" & cell.Value & "] colspan " & cell.CellSpan)
                Next
            Next
        Next
        Console.WriteLine("Starting column: " & grid.DefaultSelectedColumnIndex)

        Dim field As IDragNDropObject = New FieldItem()
        ' Index 1 is the Repeater, given the Above, Repeater, Below order that passing True
        ' produces in the tests.
        Dim tableRow As LayoutSection = grid.LayoutSections(1)
        Dim drop As New DropEventArgs(New TreeNode(field.FieldName), tableRow.SectionName)
        ' The drop's Cancel flag comes from the field's CanDrop, so the cell is written only when
        ' the target is the Repeater.
        drop.Cancel = Not field.CanDrop(drop.SectionName)
        If Not drop.Cancel Then
            ' The field tag replaces whatever the first cell of the table row held.
            tableRow.Layout.Row(0).Cell(0).Value = field.GetGenTagPrototype
            Console.WriteLine("Dropped " & drop.TreeNode.Text & " on " & drop.SectionName.ToString())
        End If

        Dim changed As New LayoutChangedArgs(grid.GetDataLayouts())
        ' No section name is passed, so every grid section is saved back, and sections left with
        ' only blank cells are dropped from the definition.
        definition.UpdateLayoutDefinition(changed.Layouts)
        Console.WriteLine(definition.GetXMLstring())
    End Sub

End Module
