Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>The hospital's settings; this page reads none of them yet.</summary>
    Public Class HospitalSettingsDto
    End Class

End Namespace
