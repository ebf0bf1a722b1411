Namespace Cylaza.Mediware.CAS.Domain

    Public Class BillingBLL

        ''' <summary>The IP number of the patient's admission that is not discharged, or "N".</summary>
        Public Function CheckPatientAdmittedStatus(ByVal ptNo As String) As String
            Dim ipNo As Object = DataAccess.GetValue("SELECT ip_no FROM admission WHERE pt_no = @pt_no AND ipd_disdate IS NULL ORDER BY ipd_date DESC LIMIT 1", "pt_no", ptNo)
            Return If(ipNo Is Nothing, "N", CStr(ipNo))
        End Function

    End Class

End Namespace
