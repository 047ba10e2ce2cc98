Option Strict On
Option Explicit On


Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Diagnostics
Imports System.CodeDom.Compiler


<GeneratedCodeAttribute("xsd", "2.0.50727.42"), SerializableAttribute(), DesignerCategoryAttribute("code"), _
 DebuggerStepThroughAttribute()> _
Partial Public Class RowControl

    Private cellField() As ColumnControl

    Private rowAttributesField() As AttributeType

    Sub New()
        MyBase.New()
    End Sub

    <XmlElement("Cell")> _
     Public Property Cell() As ColumnControl()
        Get
            Return Me.cellField
        End Get
        Set(ByVal value As ColumnControl())
            Me.cellField = value
        End Set
    End Property

    <XmlArrayItem("Attribute", IsNullable:=False)> _
    Public Property RowAttributes() As AttributeType()
        Get
            Return Me.rowAttributesField
        End Get
        Set(ByVal value As AttributeType())
            Me.rowAttributesField = value
        End Set
    End Property

    Public Function Clone() As RowControl
        Return GetFromString(GetXMLstring())
    End Function

    Public Shared Function GetFromString(ByVal str As String) As RowControl
        Dim xms As XmlSerializer = New XmlSerializer(GetType(RowControl))
        Dim reader As New StringReader(str)
        Dim rt As RowControl = CType(xms.Deserialize(reader), RowControl)
        reader.Close()
        Return rt
    End Function


    Public Function GetXMLstring() As String
        Dim xms As XmlSerializer = New XmlSerializer(GetType(RowControl))
        Dim str As New StringWriter

        xms.Serialize(str, Me)
        GetXMLstring = str.ToString
        str.Close()
    End Function
    Public Function ClonnedAttributes() As AttributeType()
        Return Clone.RowAttributes
    End Function

    Public Function HasAttribute(ByVal name As String) As Boolean
        If RowAttributes IsNot Nothing Then
            For Each attrib As AttributeType In RowAttributes
                If attrib.Name = name Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim newAttribute As New AttributeType
        newAttribute.Name = attributeName
        newAttribute.AttributeValue = attributeValue

        Dim attributes As New ArrayList
        If RowAttributes IsNot Nothing Then
            attributes.AddRange(RowAttributes)
        End If

        attributes.Add(newAttribute)

        RowAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class AttributeType

    Private nameField As String

    Private attributeValueField As String

    Sub New()
        MyBase.New()
        Me.nameField = ""
        Me.attributeValueField = ""
    End Sub


    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property


    Public Property AttributeValue() As String
        Get
            Return Me.attributeValueField
        End Get
        Set(ByVal value As String)
            Me.attributeValueField = value
        End Set
    End Property

    Public Shared Function Clone(ByVal attributes() As AttributeType) As AttributeType()
        Dim col As New ColumnControl
        col.CellAttributes = attributes
        Return col.ClonnedAttributes
    End Function

    Public Shared Function GetFromString(ByVal str As String) As AttributeType
        Dim xms As XmlSerializer = New XmlSerializer(GetType(AttributeType))
        Dim reader As New StringReader(str)
        Dim rt As AttributeType = CType(xms.Deserialize(reader), AttributeType)
        reader.Close()
        Return rt
    End Function


    Public Function GetXMLstring() As String
        Dim xms As XmlSerializer = New XmlSerializer(GetType(AttributeType))
        Dim str As New StringWriter

        xms.Serialize(str, Me)
        GetXMLstring = str.ToString
        str.Close()
    End Function

    Public Shared Sub AddOrUpdateAttribute(ByRef attributes() As AttributeType, ByVal name As String, ByVal value As String)
        Dim newAttribute As New AttributeType
        newAttribute.Name = name
        newAttribute.AttributeValue = value

        If HasAttribute(attributes, name) Then
            For Each attr As AttributeType In attributes
                If attr.Name.ToLower = name.ToLower Then
                    attr.Name = name
                    attr.AttributeValue = value
                End If
            Next
        Else
            Dim tmp As New ArrayList
            If attributes IsNot Nothing Then
                tmp.AddRange(attributes)
            End If

            tmp.Add(newAttribute)

            attributes = CType(tmp.ToArray(GetType(AttributeType)), AttributeType())
        End If
    End Sub

    Public Shared Sub RemoveAttribute(ByRef attributes() As AttributeType, ByVal name As String)
        If attributes Is Nothing Then
            Return
        End If

        Dim tmp As New ArrayList
        For Each attr As AttributeType In attributes
            If attr.Name.ToLower <> name.ToLower Then
                tmp.Add(attr)
            End If
        Next

        attributes = CType(tmp.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public Shared Function HasAttribute(ByVal attributes() As AttributeType, ByVal name As String) As Boolean
        If attributes Is Nothing Then
            Return False
        End If
        For Each attrib As AttributeType In attributes
            If attrib.Name.ToLower = name.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Shared Function GetAttributeValue(ByVal attributes() As AttributeType, ByVal name As String) As String
        If attributes Is Nothing Then
            Return ""
        End If
        For Each attrib As AttributeType In attributes
            If attrib.Name.ToLower = name.ToLower Then
                If attrib.AttributeValue Is Nothing Then
                    Return ""
                Else
                    Return attrib.AttributeValue
                End If
            End If
        Next
        Return ""
    End Function

    Public Shared Function GetAttributeIntValue(ByVal attributes() As AttributeType, ByVal name As String, ByVal defaultValue As Integer) As Integer
        If attributes Is Nothing Then
            Return defaultValue
        End If
        Dim attributeValue As Integer
        For Each attrib As AttributeType In attributes
            If attrib.Name.ToLower = name.ToLower Then
                Try
                    attributeValue = Convert.ToInt32(attrib.AttributeValue)
                Catch ex As Exception
                    attributeValue = defaultValue
                End Try
                Return attributeValue
            End If
        Next
        Return defaultValue
    End Function

End Class
