''' <summary>
''' Tests whether toCheck occurs anywhere in source under the given comparison, so callers can pick
''' case-insensitive matching.
''' </summary>
Module ExtensionModule
    Public Function ContainsNC(ByVal source As String, ByVal toCheck As String, ByVal comp As StringComparison) As Boolean
        Return source.IndexOf(toCheck, comp) >= 0

    End Function

End Module
