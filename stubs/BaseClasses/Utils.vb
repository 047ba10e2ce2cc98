' Stand-in for the maker's run-time library BaseClasses, which can't be had here: only the
' members that GalvaVikDesigner calls, written from those callers.
Imports System.IO

Namespace Utils

    Public Class StringUtils
        Public Shared Function InvariantUCase(ByVal value As String) As String
            Return value.ToUpperInvariant()
        End Function
    End Class

    Public Class SharedUtils
        ''' <summary>
        ''' Joins the parts below the running program's base directory.
        ''' </summary>
        Public Shared Function GetCombinedPath(ByVal ParamArray parts() As String) As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.Combine(parts))
        End Function
    End Class

End Namespace
