Imports Npgsql

''' <summary>The rows that the tests put into the site's database; each test makes patients of its own.</summary>
Public Module Data
    Public Const Connection As String = "Host=127.0.0.1;Port=5433;Username=postgres;Database=opbills"

    ''' <summary>Runs the SQL; args are pairs of a parameter's name and its value.</summary>
    Public Function Run(ByVal sql As String, ByVal ParamArray args() As Object) As Object
        Using cn As New NpgsqlConnection(Connection)
            cn.Open()
            Using cmd As New NpgsqlCommand(sql, cn)
                For i As Integer = 0 To args.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), args(i + 1))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A hospital (H1 with the defaults) with its IP tax mode, MRP basis, whether a price below the purchase rate is allowed, and GST (Y) or VAT (V).</summary>
    Public Function Hospital(Optional ByVal taxMode As String = "Y", Optional ByVal mrpBasis As String = "N", Optional ByVal allowLess As String = "N", Optional ByVal gst As String = "Y") As String
        Dim settings As String = taxMode & mrpBasis & allowLess & gst
        Dim code As String = If(settings = "YNNY", "H1", "H" & settings)
        Run("INSERT INTO hospital VALUES (@code, 2, @mode, 'NIL', @basis, @allow, @gst) ON CONFLICT DO NOTHING",
            "code", code, "mode", taxMode, "basis", mrpBasis, "allow", allowLess, "gst", gst)
        Return code
    End Function

    ''' <summary>A new patient, admitted two days ago as 'IP' || pt, with an OP visit before the admission (pt || '-V0') and one after it (pt || '-V1').</summary>
    Public Function NewPatient() As String
        Dim pt As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 9).ToUpper()
        Hospital()
        Run("INSERT INTO salutation VALUES ('S1', 'Mr') ON CONFLICT DO NOTHING;
             INSERT INTO patient VALUES (@pt, 'S1', 'John', 'M', CURRENT_DATE - INTERVAL '40 years');
             INSERT INTO admission (ip_no, pt_no, ipd_date, bd_code, bdc_no, sc_code, rc_code, ins_slno, ipc_taxreq) VALUES ('IP' || @pt, @pt, now() - INTERVAL '2 days', 'B12', '12', '', 'RC1', '', 'Y');
             INSERT INTO opvisit VALUES (@pt || '-V0', @pt, now() - INTERVAL '5 days', NULL), (@pt || '-V1', @pt, now() - INTERVAL '1 day', NULL)", "pt", pt)
        Return pt
    End Function

    ''' <summary>The patient's OP bills: lab L1 (lines CBC, LFT) and L2 (ESR) of the visit after the admission, L0 of the one before,
    ''' L3 cancelled, L4 transferred; pharmacy PH1 (PARA) and PH2 (IBU), PH3 cancelled; receipts R1 (CONSULT) and R2 (REVIEW);
    ''' advance A1, A2 cancelled; request RQ1 of the visit. A bill's number is its serial.</summary>
    Public Sub OpBills(ByVal pt As String)
        Run("INSERT INTO labbill (bmc_slno, bm_no, pt_no, vsc_slno, bmd_date, bmn_netamt, bmn_tottax, bmn_cancel, bmc_transfer) VALUES
                (@pt || '-L1', @pt || '-L1', @pt, @pt || '-V1', now() - INTERVAL '1 day', 300, 5, NULL, 'N'), (@pt || '-L2', @pt || '-L2', @pt, @pt || '-V1', now(), 100, 0, NULL, 'N'),
                (@pt || '-L0', @pt || '-L0', @pt, @pt || '-V0', now(), 50, 0, NULL, 'N'), (@pt || '-L3', @pt || '-L3', @pt, @pt || '-V1', now(), 50, 0, 'Y', 'N'),
                (@pt || '-L4', @pt || '-L4', @pt, @pt || '-V1', now(), 50, 0, NULL, 'Y');
             INSERT INTO labbilldetl (bmc_slno, pd_code, pdn_qty, pdn_rate, bmn_netamt, bmd_coll, bdc_taxcode, bdn_taxper, bdn_tottax) VALUES
                (@pt || '-L1', 'CBC', 1, 200, 200, now(), 'T5', 5, 5), (@pt || '-L1', 'LFT', 1, 100, 100, NULL, NULL, 0, 0), (@pt || '-L2', 'ESR', 1, 100, 100, NULL, NULL, 0, 0);
             INSERT INTO phbill (bmc_slno, bm_no, pt_no, vsc_slno, bmd_date, bmn_netamt, mh_code, bmc_cancel, bmc_transfer) VALUES
                (@pt || '-PH1', @pt || '-PH1', @pt, @pt || '-V1', now() - INTERVAL '1 day', 112, 'H1', 'N', 'N'), (@pt || '-PH2', @pt || '-PH2', @pt, @pt || '-V1', now(), 20, 'H1', 'N', 'N'),
                (@pt || '-PH3', @pt || '-PH3', @pt, @pt || '-V1', now(), 20, 'H1', 'Y', 'N');
             INSERT INTO phbilldetl (bmc_slno, bdn_slno, it_code, bdn_qty, itn_mrp, itn_originalmrp, itn_prate, txn_salper, tx_code, itc_mrptype, itn_pack, itn_strip, itn_breakqty, bdc_saletype, bdc_taxonnet, itd_expdate) VALUES
                (@pt || '-PH1', '1', 'PARA', 2, 50, 50, 40, 12, 'G12', 'N', 1, 10, 10, 'N', 'N', '2030-01-31'), (@pt || '-PH2', '1', 'IBU', 1, 20, 20, 15, 0, 'G0', 'N', 1, 10, 10, 'N', 'N', NULL);
             INSERT INTO receipt (rpc_slno, pt_no, vsc_slno, rpd_date, do_code, rpn_amount) VALUES (@pt || '-R1', @pt, @pt || '-V1', now() - INTERVAL '1 day', 'DR1', 500), (@pt || '-R2', @pt, @pt || '-V1', now(), 'DR1', 200);
             INSERT INTO receiptdetl VALUES (@pt || '-R1', 'CONSULT', 500), (@pt || '-R2', 'REVIEW', 200);
             INSERT INTO opadvance (ar_slno, pt_no, ar_no, ard_date, arn_amount, arc_type, arn_cash, arc_cancel) VALUES
                (@pt || '-A1', @pt, @pt || '-A1', now(), 1000, 'C', 1000, NULL), (@pt || '-A2', @pt, @pt || '-A2', now(), 700, 'C', 700, 'Y');
             INSERT INTO request VALUES (@pt || '-RQ1', @pt || '-V1', NULL)", "pt", pt)
    End Sub

    ''' <summary>A browser signed in at the hospital that has searched the patient.</summary>
    Public Function Searched(ByVal pt As String, Optional ByVal hoCode As String = "H1") As Browser
        Dim browser As New Browser
        browser.SignIn(hoCode)
        browser.Click("btnPatientSearch", "txtPatientID", pt)
        Return browser
    End Function
End Module
