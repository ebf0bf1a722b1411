Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>What a Retrieve looks for; an empty one asks for all.</summary>
    Public Class Criteria
    End Class

End Namespace
