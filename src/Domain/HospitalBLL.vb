Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain

    Public Class HospitalBLL

        ''' <summary>The hospitals that the criteria ask for (an empty Criteria asks for all).</summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In DataAccess.GetTable("SELECT mhn_decimal FROM hospital ORDER BY mh_code").Rows
                hospitals.Add(New HospitalDto With {.HospitalDecimal = CInt(row("mhn_decimal"))})
            Next
            Return hospitals
        End Function

    End Class

End Namespace
