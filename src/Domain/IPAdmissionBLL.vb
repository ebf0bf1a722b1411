Imports Cylaza.Mediware.CAS.Core
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>An admission (IP) and the OP bills of its patient that may be transferred into it.</summary>
    Public Class IPAdmissionBLL

        ''' <summary>
        ''' GetValue turns both a missing patient and a NULL name into Nothing before CStr.
        ''' </summary>
        Public Function GetPatientName(ByVal ptNo As String) As String
            Return CStr(DataAccess.GetValue("SELECT ptc_ptname FROM patient WHERE pt_no = @pt_no", "pt_no", ptNo))
        End Function

        ''' <summary>
        ''' An empty table for an unknown IP number, otherwise that admission's row.
        ''' </summary>
        Public Function GetOPTransferData(ByVal ipNo As String) As DataTable
            Return DataAccess.GetTable("SELECT ipd_date, bd_code, sc_code, rc_code, ins_slno, bdc_no, ipc_taxreq FROM admission WHERE ip_no = @ip_no", "ip_no", ipNo)
        End Function

        ''' <summary>How often the patient stands in the death register.</summary>
        Public Function RmBlockCheckDeath(ByVal ptNo As String) As Integer
            ' COUNT(*) always returns a number, so CInt never sees Nothing; 0 means not
            ' registered.
            Return CInt(DataAccess.GetValue("SELECT COUNT(*) FROM deathregister WHERE pt_no = @pt_no", "pt_no", ptNo))
        End Function

        ''' <summary>
        ''' No rows means the patient is not blocked.
        ''' </summary>
        Public Function CheckBlockedPatient(ByVal ptNo As String) As DataTable
            Return DataAccess.GetTable("SELECT reason, ptc_stop FROM blockedpatient WHERE pt_no = @pt_no", "pt_no", ptNo)
        End Function

        ''' <summary>The balance that the patient's pharmacy bills at the hospital still owe, "0" where none.</summary>
        Public Function CheckPharmacyDuePatient(ByVal ptNo As String, ByVal mhCode As String) As String
            ' COALESCE makes the sum 0 when there is no bill, so CDec always gets a number. A NULL
            ' cancel flag counts as not cancelled.
            Dim due As Decimal = CDec(DataAccess.GetValue("SELECT COALESCE(SUM(bmn_balance), 0) FROM phbill WHERE pt_no = @pt_no AND mh_code = @mh_code AND COALESCE(bmc_cancel, 'N') <> 'Y'",
                                                          "pt_no", ptNo, "mh_code", mhCode))
            ' A zero due of any scale, such as 0.00, returns "0". Any other due is written by
            ' Decimal.ToString in the current culture.
            Return If(due = 0, "0", due.ToString())
        End Function

        Public Function GetPatientDataOpTransfer(ByVal ptNo As String) As DataTable
            ' The LEFT JOIN keeps a patient who has no salutation, with sac_alias NULL. The age is
            ' whole years from ptd_dob to today, and NULL without a birth date.
            Return DataAccess.GetTable("SELECT s.sac_alias, p.ptc_ptname, p.ptc_sex, DATE_PART('year', AGE(p.ptd_dob))::INTEGER AS age FROM patient p " &
                                       "LEFT JOIN salutation s ON s.sa_code = p.sa_code WHERE p.pt_no = @pt_no", "pt_no", ptNo)
        End Function

        ''' <summary>The patient's OP visits from the admission's day on.</summary>
        Public Function GetVisitNumbers(ByVal ptNo As String, ByVal admDate As DateTime) As DataTable
            ' The CAST drops the admission's time, so for an admission at 14:30 a visit at 09:00
            ' that day is still listed.
            Return DataAccess.GetTable("SELECT vsc_slno, ins_slno FROM opvisit WHERE pt_no = @pt_no AND vsd_date >= CAST(@adm_date AS DATE) ORDER BY vsd_date",
                                       "pt_no", ptNo, "adm_date", admDate)
        End Function

        ' The lists below take the visits as the page writes them, quoted and comma-separated ('V1','V2'),
        ' and leave out what is cancelled or transferred; ipNo, the admission they would go to, is not read.

        Public Function GetLabDataOpTransfer(ByVal ptNo As String, ByVal ipNo As String, ByVal visitNumbers As String) As DataTable
            ' The cancel and transfer tests match the WHERE that SaveOpBillTransfer uses to mark a
            ' lab bill. A bill listed here that fails that test stops the save.
            Return DataAccess.GetTable("SELECT * FROM labbill WHERE pt_no = @pt_no AND vsc_slno = ANY(@visits) AND COALESCE(bmn_cancel, 'N') <> 'Y' AND COALESCE(bmc_transfer, 'N') <> 'Y' ORDER BY bmd_date, bmc_slno",
                                       "pt_no", ptNo, "visits", VisitList(visitNumbers))
        End Function

        Public Function GetLabBillDetlOpTransfer(ByVal bmcSlNo As String) As DataTable
            ' Returns every column, and rpn_totcopayment a second time under the name
            ' rpn_copayment.
            Return DataAccess.GetTable("SELECT *, rpn_totcopayment AS rpn_copayment FROM labbilldetl WHERE bmc_slno = @bmc_slno", "bmc_slno", bmcSlNo)
        End Function

        Public Function GetPharmacyDataOpTransfer(ByVal ptNo As String, ByVal ipNo As String, ByVal visitNumbers As String) As DataTable
            Return DataAccess.GetTable("SELECT * FROM phbill WHERE pt_no = @pt_no AND vsc_slno = ANY(@visits) AND COALESCE(bmc_cancel, 'N') <> 'Y' AND COALESCE(bmc_transfer, 'N') <> 'Y' ORDER BY bmd_date, bmc_slno",
                                       "pt_no", ptNo, "visits", VisitList(visitNumbers))
        End Function

        Public Function GetPharmacyBillDetlOpTransfer(ByVal bmcSlNo As String) As DataTable
            ' Lines come in bdn_slno order.
            Return DataAccess.GetTable("SELECT * FROM phbilldetl WHERE bmc_slno = @bmc_slno ORDER BY bdn_slno", "bmc_slno", bmcSlNo)
        End Function

        Public Function GetConsultationDataOpTransfer(ByVal ptNo As String, ByVal ipNo As String, ByVal visitNumbers As String) As DataTable
            ' NULL rpc_cancel and NULL rpc_transfer both count as 'N'.
            Return DataAccess.GetTable("SELECT * FROM receipt WHERE pt_no = @pt_no AND vsc_slno = ANY(@visits) AND COALESCE(rpc_cancel, 'N') <> 'Y' AND COALESCE(rpc_transfer, 'N') <> 'Y' ORDER BY rpd_date, rpc_slno",
                                       "pt_no", ptNo, "visits", VisitList(visitNumbers))
        End Function

        Public Function GetConsultationDetlOpTransfer(ByVal rpcSlNo As String) As DataTable
            Return DataAccess.GetTable("SELECT * FROM receiptdetl WHERE rpc_slno = @rpc_slno", "rpc_slno", rpcSlNo)
        End Function

        Public Function GetAdvanceDataOpTransfer(ByVal ptNo As String) As DataTable
            ' The balance is amount less refund; a NULL refund makes it NULL.
            Return DataAccess.GetTable("SELECT *, arn_amount - arn_refund AS balance FROM opadvance WHERE pt_no = @pt_no AND COALESCE(arc_cancel, 'N') <> 'Y' AND COALESCE(arc_transfer, 'N') <> 'Y' ORDER BY ard_date, ar_slno",
                                       "pt_no", ptNo)
        End Function

        ''' <summary>Writes the ticked OP bills into the admission in one transaction: each lab and pharmacy bill becomes an IP bill
        ''' with a serial of its own, each advance an IP advance, each consultation receipt is tied to the admission, the OP originals
        ''' are marked transferred, and, where visit numbers are given, the requests of those visits move to the admission.
        ''' True only when all of it was written; otherwise nothing is. The page has applied taxRequired to the amounts already.</summary>
        Public Function SaveOpBillTransfer(ByVal labBills As List(Of billMastDto), ByVal pharmacyBills As List(Of OPBillTransferDto), ByVal advances As List(Of IPAdvanceDTO),
                                           ByVal receipts As List(Of ReceiptDTO), ByVal ipNo As String, ByVal taxRequired As String, ByVal visitNumbers As String) As Boolean
            ' One connection and one transaction carry every insert and update, so a failure in
            ' any of them undoes them all. The Using disposes both even after a rollback.
            Using cn As NpgsqlConnection = DataAccess.OpenConnection(), tx As NpgsqlTransaction = cn.BeginTransaction()
                Try
                    For Each bill As billMastDto In labBills
                        ' Each lab bill draws its own serial, which its lines share.
                        Dim slNo As String = NewSlNo(cn, tx)
                        ' Writes the DTO with bmc_slno replaced by the new serial; billDetlList is
                        ' skipped as generic.
                        DataAccess.Insert(cn, tx, "labbill", bill, "bmc_slno", slNo)
                        For Each line As billdetlDto In bill.billDetlList
                            DataAccess.Insert(cn, tx, "labbilldetl", line, "bmc_slno", slNo)
                        Next
                        ' Uses the DTO's BMC_SLNO, which still holds the OP serial, not slNo. If
                        ' the bill has been transferred or cancelled since it was listed, no row
                        ' matches and the save rolls back.
                        MarkTransferred(cn, tx, "UPDATE labbill SET bmc_transfer = 'Y' WHERE bmc_slno = @slno AND COALESCE(bmn_cancel, 'N') <> 'Y' AND COALESCE(bmc_transfer, 'N') <> 'Y'", "slno", bill.BMC_SLNO)
                    Next
                    For Each bill As OPBillTransferDto In pharmacyBills
                        ' Pharmacy bills use the same sequence as lab bills, so no two copies
                        ' share a serial.
                        Dim slNo As String = NewSlNo(cn, tx)
                        DataAccess.Insert(cn, tx, "phbill", bill, "bmc_slno", slNo)
                        For Each line As pbilldetlDto In bill.pbilldetlDtoList
                            DataAccess.Insert(cn, tx, "phbilldetl", line, "bmc_slno", slNo)
                        Next
                        MarkTransferred(cn, tx, "UPDATE phbill SET bmc_transfer = 'Y' WHERE bmc_slno = @slno AND COALESCE(bmc_cancel, 'N') <> 'Y' AND COALESCE(bmc_transfer, 'N') <> 'Y'", "slno", bill.BMC_SLNO)
                    Next
                    For Each advance As IPAdvanceDTO In advances
                        ' No serial override: the advance is inserted as the page built it.
                        DataAccess.Insert(cn, tx, "ipadvance", advance)
                        ' The advance's SLNO identifies the OP original as ar_slno.
                        MarkTransferred(cn, tx, "UPDATE opadvance SET arc_transfer = 'Y' WHERE ar_slno = @slno AND COALESCE(arc_cancel, 'N') <> 'Y' AND COALESCE(arc_transfer, 'N') <> 'Y'", "slno", advance.SLNO)
                    Next
                    For Each receipt As ReceiptDTO In receipts
                        ' A receipt is not copied. The OP row itself is tied to the admission,
                        ' taking its IP number from the DTO's Vsc_SlNo rather than from ipNo. The
                        ' slno pair goes last, as MarkTransferred requires.
                        MarkTransferred(cn, tx, "UPDATE receipt SET rpc_transfer = 'Y', ip_no = @ip_no, rc_code = @rc_code, bd_code = @bd_code WHERE rpc_slno = @slno AND COALESCE(rpc_cancel, 'N') <> 'Y' AND COALESCE(rpc_transfer, 'N') <> 'Y'",
                                        "ip_no", receipt.Vsc_SlNo, "rc_code", receipt.Pd_Code, "bd_code", receipt.Sw_Code, "slno", receipt.Rpc_SlNo)
                    Next
                    ' Nothing compares equal to "" in VB, so a missing list also skips this step.
                    If visitNumbers <> "" Then
                        ' The row count is not checked; a visit with no requests is fine.
                        DataAccess.Command(cn, tx, "UPDATE request SET ip_no = @ip_no WHERE vsc_slno = ANY(@visits)", "ip_no", ipNo, "visits", VisitList(visitNumbers)).ExecuteNonQuery()
                    End If
                    ' Reached only when every bill, advance and receipt was marked exactly once.
                    tx.Commit()
                    Return True
                Catch ex As Exception
                    ' Undoes every insert and update. Serials already drawn from slno_seq are not
                    ' returned, since PostgreSQL sequences ignore rollback.
                    tx.Rollback()
                    Call New GenFunction().AddToLogFile("Method : SaveOpBillTransfer , Exception: " & ex.Message, ex)
                    Return False
                End Try
            End Using
        End Function

        ''' <summary>
        ''' nextval runs on the transaction's connection, so the serial comes in the same session as
        ''' the inserts.
        ''' </summary>
        Private Shared Function NewSlNo(ByVal cn As NpgsqlConnection, ByVal tx As NpgsqlTransaction) As String
            Return DataAccess.Command(cn, tx, "SELECT nextval('slno_seq')::TEXT").ExecuteScalar().ToString()
        End Function

        ''' <summary>Marks one OP original transferred; one that is gone, cancelled or transferred already stops the whole save.</summary>
        Private Shared Sub MarkTransferred(ByVal cn As NpgsqlConnection, ByVal tx As NpgsqlTransaction, ByVal sql As String, ByVal ParamArray args() As Object)
            ' Exactly one row must change: 0 means the original is gone, cancelled or transferred,
            ' and more than one also stops the save.
            If DataAccess.Command(cn, tx, sql, args).ExecuteNonQuery() <> 1 Then
                ' Every caller passes the serial as the last value, so the message names the
                ' original that failed.
                Throw New InvalidOperationException("Cancelled or transferred already: " & CStr(args(args.Length - 1)))
            End If
        End Sub

        Private Shared Function VisitList(ByVal visitNumbers As String) As String()
            ' "'V1', 'V2'" splits into "'V1'" and " 'V2'" and trims to V1 and V2. An empty string
            ' gives one empty element, and Nothing makes Split throw.
            Return visitNumbers.Split(","c).Select(Function(visit) visit.Trim().Trim("'"c)).ToArray()
        End Function

    End Class

End Namespace
