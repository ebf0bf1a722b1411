Namespace Cylaza.Mediware.CAS.Domain

    Public Class PharmacyBLL

        ''' <summary>The hospital's row, with its pharmacy tax settings (the MHC_ columns).</summary>
        Public Function GetHospital(ByVal mhCode As String) As DataTable
            Return DataAccess.GetTable("SELECT * FROM hospital WHERE mh_code = @mh_code", "mh_code", mhCode)
        End Function

        ''' <summary>Whether the admission's bills carry tax (column Taxreq); the admission alone decides, ptNo is not read.</summary>
        Public Function GetTaxRequiredParameter(ByVal ipNo As String, ByVal ptNo As String) As DataTable
            Return DataAccess.GetTable("SELECT ipc_taxreq AS taxreq FROM admission WHERE ip_no = @ip_no", "ip_no", ipNo)
        End Function

        ''' <summary>What the co-payment of the patient's insurance is reckoned on (IP_COPERBASEDON: N net, G gross, D before discount).</summary>
        Public Function GetCoPayDetailsFromPatInsurance(ByVal insSlNo As String, ByVal mhCode As String, ByVal scCode As String) As DataTable
            Return DataAccess.GetTable("SELECT ip_coperbasedon FROM patinsurance WHERE ins_slno = @ins_slno AND mh_code = @mh_code AND COALESCE(sc_code, '') = COALESCE(@sc_code, '')",
                                       "ins_slno", insSlNo, "mh_code", mhCode, "sc_code", scCode)
        End Function

    End Class

End Namespace
