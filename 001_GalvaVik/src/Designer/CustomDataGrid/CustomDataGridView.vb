' Defines the event-argument classes for the custom data grid; each one takes its values in the
' constructor and exposes them through properties. DropEventArgs.Cancel is the only member that
' can change after construction. Arrays are kept by reference, so later edits to a passed array
' show through the property.
Imports System.ComponentModel
Imports GalvaVik.Parser

Namespace Designer.CustomDataGrid

    ''' <summary>
    ''' Carries both tag lists of one change together with the section it applies to. A handler can
    ''' then act on additions and removals in a single call.
    ''' </summary>
    Public Class ChangeOnQEEventArgs
        Private _addedtags As Parser.Tag()
        Private _removedtags As Parser.Tag()
        Private _sectionName As SectionNameType

        Public Sub New(ByVal addedtags As Parser.Tag(), ByVal removedtags As Parser.Tag(), ByVal sectionName As SectionNameType)
            _addedtags = addedtags
            _removedtags = removedtags
            _sectionName = sectionName
        End Sub

        Public ReadOnly Property AddedTag() As Parser.Tag()
            Get
                Return _addedtags
            End Get
        End Property

        ''' <summary>
        ''' Returns the removed-tags array from the constructor's second argument, not the added
        ''' ones.
        ''' </summary>
        Public ReadOnly Property RemovededTag() As Parser.Tag()
            Get
                Return _removedtags
            End Get
        End Property

        Public ReadOnly Property SectionName() As SectionNameType
            Get
                Return _sectionName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds only the tags; unlike ChangeOnQEEventArgs it names no section.
    ''' </summary>
    Public Class RemoveFromCellEventArgs
        Private _tags As Parser.Tag()

        Public Sub New(ByVal tags As Parser.Tag())
            _tags = tags
        End Sub

        Public ReadOnly Property Tag() As Parser.Tag()
            Get
                Return _tags
            End Get
        End Property
    End Class

    Public Class DropEventArgs
        ''' <summary>
        ''' Starts False, so a drop goes ahead unless a handler sets Cancel.
        ''' </summary>
        Private _cancel As Boolean = False
        Private _treeNode As System.Windows.Forms.TreeNode
        Private _sectionName As SectionNameType

        ''' <summary>
        ''' Cancel is not a constructor parameter, so every new instance begins uncancelled.
        ''' </summary>
        Public Sub New(ByVal treeNode As System.Windows.Forms.TreeNode, ByVal sectionName As SectionNameType)
            _treeNode = treeNode
            _sectionName = sectionName
        End Sub

        Public ReadOnly Property TreeNode() As System.Windows.Forms.TreeNode
            Get
                Return _treeNode
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return _cancel
            End Get
            Set(ByVal value As Boolean)
                _cancel = value
            End Set
        End Property

        Public ReadOnly Property SectionName() As SectionNameType
            Get
                Return _sectionName
            End Get
        End Property
    End Class

    Public Class LayoutChangedArgs

        ''' <summary>
        ''' Holds the array given to the constructor as it is, without copying it.
        ''' </summary>
        Private _layouts As DataLayout()

        Public Sub New(ByVal layouts As DataLayout())
            _layouts = layouts
        End Sub

        Public ReadOnly Property Layouts() As DataLayout()
            Get
                Return _layouts
            End Get
        End Property
    End Class

End Namespace
