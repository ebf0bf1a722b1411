Namespace Cylaza.Mediware.CAS.Domain

    Public Class PatientBLL

        ''' <summary>The patient number as it is stored, whatever case it was typed in; an unknown number comes back as typed.</summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            Dim stored As Object = DataAccess.GetValue("SELECT pt_no FROM patient WHERE UPPER(pt_no) = UPPER(@pt_no)", "pt_no", ptNo)
            Return If(stored Is Nothing, ptNo, CStr(stored))
        End Function

    End Class

End Namespace
