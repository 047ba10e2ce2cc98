' Declares the members a drag-and-drop designer object exposes: names, object type, table and
' field, a payload, and a check for whether it can drop into a given section.
Option Strict On

Imports System.Windows.Forms

Namespace DesignerUI

    Public Interface IDragNDropObject
        ReadOnly Property Names() As String()
        ReadOnly Property ObjectType() As String
        Function CanDrop(ByVal SectionName As Designer.SectionNameType) As Boolean
        ReadOnly Property GetGenTagPrototype() As String
        ReadOnly Property TableName() As String
        ReadOnly Property FieldName() As String
        ReadOnly Property Payload() As Object
    End Interface

End Namespace
