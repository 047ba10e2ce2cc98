' Models one layout cell as an XML-serializable object: a text Value plus an array of name/value
' attributes. Copies are made by serializing the object to an XML string with XmlSerializer and
' deserializing it again, so Clone and ClonnedAttributes return objects separate from the source.
' The attribute helpers work on that one array. They read spans from it with a default of 1, test
' for a name, append entries by rebuilding the array, or overwrite the values of matching entries.
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization
Imports System.Diagnostics
Imports System.CodeDom.Compiler

<GeneratedCodeAttribute("xsd", "2.0.50727.42"), SerializableAttribute(), DebuggerStepThroughAttribute(), DesignerCategoryAttribute("code")> _
Partial Public Class ColumnControl

    Private valueField As String = ""

    Private cellAttributesField() As AttributeType

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' XmlSerializer leaves the Value element out when it equals this default, and the field starts
    ''' with the same value.
    ''' </summary>
    <DefaultValue("")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Each array entry is written as an Attribute element inside the CellAttributes element.
    ''' </summary>
    <XmlArrayItem("Attribute", IsNullable:=False)> _
      Public Property CellAttributes() As AttributeType()
        Get
            Return Me.cellAttributesField
        End Get
        Set(ByVal Value As AttributeType())
            Me.cellAttributesField = Value
        End Set
    End Property

    Public Function Clone() As ColumnControl
        ' The XML round trip gives a deep copy of everything the serializer writes; members the
        ' serializer skips are not carried over.
        Return GetFromString(GetXMLstring())
    End Function

    Public Shared Function GetFromString(ByVal str As String) As ColumnControl
        Dim xms As XmlSerializer = New XmlSerializer(GetType(ColumnControl))
        Dim reader As New StringReader(str)
        Dim rt As ColumnControl = CType(xms.Deserialize(reader), ColumnControl)
        reader.Close()
        Return rt
    End Function


    Public Function GetXMLstring() As String
        Dim xms As XmlSerializer = New XmlSerializer(GetType(ColumnControl))
        Dim str As New StringWriter

        xms.Serialize(str, Me)
        GetXMLstring = str.ToString
        str.Close()
    End Function

    Public Function ClonnedAttributes() As AttributeType()
        ' Clones the whole cell and keeps only the attribute array, so callers can edit the result
        ' without changing this cell.
        Return Clone.CellAttributes
    End Function

    Public Function HasAttribute(ByVal name As String) As Boolean
        If CellAttributes Is Nothing Then
            Return False
        End If

        ' Stops at the first entry whose name matches.
        For Each attrib As AttributeType In CellAttributes
            If attrib.Name = name Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Defaults to 1 when the attribute is missing or not a number.
    ''' </summary>
    Public ReadOnly Property RowSpan() As Integer
        Get
            Return AttributeType.GetAttributeIntValue(CellAttributes, "rowspan", 1)
        End Get
    End Property

    Public ReadOnly Property CellSpan() As Integer
        Get
            Return AttributeType.GetAttributeIntValue(CellAttributes, "colspan", 1)
        End Get
    End Property

    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim newAttribute As New AttributeType
        newAttribute.Name = attributeName
        newAttribute.AttributeValue = attributeValue

        ' Copies the current entries into a list and appends without checking for duplicates, so
        ' the same name can appear twice. The property then receives a new array one element
        ' longer.
        Dim attributes As New ArrayList
        If CellAttributes IsNot Nothing Then
            attributes.AddRange(CellAttributes)
        End If

        attributes.Add(newAttribute)

        CellAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public Sub UpdateAttribute(ByVal attributeName As String, ByVal attributeValue As String)

        If CellAttributes IsNot Nothing Then
            If CellAttributes.Length <= 0 Then
                Exit Sub
            End If

            ' Every matching entry is overwritten. When no name matches, nothing is added, unlike
            ' AddAttribute.
            For Each attr As AttributeType In CellAttributes
                If attr.Name.Equals(attributeName) Then
                    attr.AttributeValue = attributeValue
                End If
            Next
        End If
    End Sub

End Class
