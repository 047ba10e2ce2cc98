Namespace Parser

    ''' <summary>
    ''' A tag of the page's markup, as the grid's events hand it on.
    ''' </summary>
    Public Class Tag
    End Class

End Namespace
