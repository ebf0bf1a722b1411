Namespace Cylaza.Mediware.CAS.Domain

    Public Class OPBillBLL

        ''' <summary>"Y" where a patient's pharmacy due is to be shown.</summary>
        Public Function DueAlertParameter() As String
            Return CStr(DataAccess.GetValue("SELECT opc_duealert FROM opparameter LIMIT 1"))
        End Function

    End Class

End Namespace
