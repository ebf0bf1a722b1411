Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A hospital of the group.</summary>
    Public Class HospitalDto
        ''' <summary>How many decimals the hospital's amounts carry.</summary>
        Public Property HospitalDecimal As Integer
    End Class

End Namespace
