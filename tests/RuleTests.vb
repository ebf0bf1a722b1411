''' <summary>The rules that the search and the transfer rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Each row sets up one reason the patient cannot take a transfer and gives its warning; listed
    ''' tells whether the patient still loads, as for a block flagged N.
    ''' </summary>
    <Theory>
    <InlineData("DELETE FROM patient WHERE pt_no = @pt", "No such patient number is available", False)>
    <InlineData("UPDATE admission SET ipd_disdate = now() WHERE pt_no = @pt", "Patient not admitted", False)>
    <InlineData("INSERT INTO deathregister VALUES (@pt)", "Already entered in death register cannot enter", False)>
    <InlineData("INSERT INTO blockedpatient VALUES (@pt, 'Bills unpaid', 'Y')", "Bills unpaid", False)>
    <InlineData("INSERT INTO blockedpatient VALUES (@pt, 'Known allergy', 'N')", "Known allergy", True)>
    <InlineData("INSERT INTO blockedpatient VALUES (@pt, 'Patient''s dues', 'N')", "Patient\u0027s dues", True)>
    Public Sub SearchWarnsAndStopsWhereThePatientCannotBeTransferredTo(ByVal setUp As String, ByVal warning As String, ByVal listed As Boolean)
        Dim pt As String = NewPatient()
        OpBills(pt)
        Run(setUp, "pt", pt)
        Dim browser As Browser = Searched(pt)
        Assert.Contains("ShowError('Warning','" & warning & "')", browser.Html)
        Assert.Equal(listed, browser.Text("txtname") = "Mr.John")
        Assert.Equal(listed, browser.Rows("tblLabTop").Count = 2)
    End Sub

    <Fact>
    Public Sub SearchShowsAPharmacyDueOnlyWhereTheDueAlertIsOn()
        Dim pt As String = NewPatient()
        ' Every pharmacy bill's balance is set to 0, and then this patient gets an open due of 40
        ' and a cancelled one of 99.
        Run("UPDATE phbill SET bmn_balance = 0; INSERT INTO phbill (bmc_slno, pt_no, mh_code, bmn_balance, bmc_cancel) VALUES (@pt || '-D1', @pt, 'H1', 40, 'N'), (@pt || '-D2', @pt, 'H1', 99, 'Y')", "pt", pt)
        Run("DELETE FROM opparameter; INSERT INTO opparameter VALUES ('N')")
        Assert.DoesNotContain("having a due", Searched(pt).Html)
        Run("UPDATE opparameter SET opc_duealert = 'Y'")
        ' Only the uncancelled 40 counts, and it is shown with two decimals.
        Assert.Contains("This patient already having a due of 40.00", Searched(pt).Html)
        ' A patient with no due bills gets no message even with the alert on.
        Assert.DoesNotContain("having a due", Searched(NewPatient()).Html)
    End Sub

    <Fact>
    Public Sub TransferWithNothingTickedWritesNothing()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Assert.Contains("Please select atleast one row", Searched(pt).Click("btnTransfer"))
        ' COUNT(*) comes back as a bigint, so the expected value is the Long 0.
        Assert.Equal(0L, Run("SELECT COUNT(*) FROM labbill WHERE ip_no = 'IP' || @pt", "pt", pt))
    End Sub

    <Theory>
    <InlineData("UPDATE labbill SET bmc_transfer = 'Y' WHERE bmc_slno = @pt || '-L2'")>
    <InlineData("UPDATE phbilldetl SET bdn_loose = 5, itn_breakqty = 0 WHERE bmc_slno = @pt || '-PH1'")>
    Public Sub TransferWritesNothingWhenOneRowCannotBeTransferred(ByVal setUp As String)
        Dim pt As String = NewPatient()
        OpBills(pt)
        Dim browser As Browser = Searched(pt)
        ' The change is made after the search, so the page still offers L2 and PH1 while the
        ' database no longer lets one of them go.
        Run(setUp, "pt", pt)
        Assert.Contains("Data cannot be saved", browser.Click("btnTransfer", browser.Box(pt & "-L1"), "on", browser.Box(pt & "-L2"), "on", browser.Box(pt & "-PH1"), "on"))
        ' Nothing is written, and L1 and PH1 stay N; + binds before ||, so the two counts are
        ' added before the text is joined.
        Assert.Equal("0 IP bills, L1 N, PH1 N", Run(
            "SELECT (SELECT COUNT(*) FROM labbill WHERE ip_no = 'IP' || @pt) + (SELECT COUNT(*) FROM phbill WHERE ip_no = 'IP' || @pt) || ' IP bills, L1 ' ||
                    (SELECT bmc_transfer FROM labbill WHERE bmc_slno = @pt || '-L1') || ', PH1 ' || (SELECT bmc_transfer FROM phbill WHERE bmc_slno = @pt || '-PH1')", "pt", pt))
    End Sub

    <Fact>
    Public Sub LabBillOfAnAdmissionWithoutTaxCarriesNoTaxAndLeavesTheRequestsUnlessAsked()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Run("UPDATE admission SET ipc_taxreq = 'N' WHERE pt_no = @pt", "pt", pt)
        Dim browser As Browser = Searched(pt)
        Assert.Contains("Data transferred successfully", browser.Click("btnTransfer", browser.Box(pt & "-L1"), "on"))
        ' CBC carried 5% and 5 of tax, yet the IP bill and both its lines show 0.00, and RQ1 stays
        ' put because chkAllReq was not ticked.
        Assert.Equal("0.00 0.00 0.00 0 requests", Run(
            "SELECT (SELECT bmn_tottax FROM labbill WHERE ip_no = 'IP' || @pt) || ' ' || (SELECT MAX(bdn_taxper) || ' ' || MAX(bdn_tottax) FROM labbilldetl JOIN labbill USING (bmc_slno) WHERE ip_no = 'IP' || @pt) || ' ' ||
                    (SELECT COUNT(*) FROM request WHERE ip_no = 'IP' || @pt) || ' requests'", "pt", pt))
    End Sub

    ''' <summary>Transfers a pharmacy bill of one line (quantity 1) for a new patient of that hospital, with the co-payment
    ''' of the admission's insurance reckoned on coPayBasedOn where one is given; gives back the IP line's
    ''' "MRP amount saletax copayment discount taxcode".</summary>
    Private Function TransferPharmacyLine(ByVal hoCode As String, ByVal mrp As Decimal, ByVal purchaseRate As Decimal, ByVal salesTax As Decimal,
                                          ByVal discount As Decimal, ByVal coPay As Decimal, Optional ByVal coPayBasedOn As String = Nothing) As String
        Dim pt As String = NewPatient()
        ' A single line has quantity 1, pack, strip and break quantity 1, and tax on net, billed
        ' at the given hospital.
        Run("INSERT INTO phbill (bmc_slno, bm_no, pt_no, vsc_slno, mh_code) VALUES (@pt || '-PH', @pt || '-PH', @pt, @pt || '-V1', @ho);
             INSERT INTO phbilldetl (bmc_slno, bdn_slno, it_code, bdn_qty, itn_mrp, itn_originalmrp, itn_prate, txn_salper, tx_code, bmn_disper, rpn_copaymentper, rpc_scheme, bdc_taxonnet, itc_mrptype, itn_pack, itn_strip, itn_breakqty, bdc_saletype)
             VALUES (@pt || '-PH', '1', 'ITEM', 1, @mrp, @mrp, @prate, @tax, 'T', @disc, @copay, 'N', 'Y', 'N', 1, 1, 1, 'N')",
            "pt", pt, "ho", hoCode, "mrp", mrp, "prate", purchaseRate, "tax", salesTax, "disc", discount, "copay", coPay)
        ' Insurance goes on the admission, along with the hospital and the basis that the
        ' co-payment is reckoned on.
        If coPayBasedOn IsNot Nothing Then
            Run("UPDATE admission SET ins_slno = 'INS-' || @pt WHERE pt_no = @pt; INSERT INTO patinsurance VALUES ('INS-' || @pt, NULL, @ho, @basis)", "pt", pt, "ho", hoCode, "basis", coPayBasedOn)
        End If
        Dim browser As Browser = Searched(pt, hoCode)
        ' btnChangeInsurance finishes a transfer after the insurance confirmation, so posting it
        ' directly transfers whether or not there is insurance.
        Assert.Contains("Data transferred successfully", browser.Click("btnChangeInsurance", browser.Box(pt & "-PH"), "on"))
        Return CStr(Run("SELECT d.itn_mrp || ' ' || d.bdn_amount || ' ' || d.bmn_saletax || ' ' || d.rpn_copayment || ' ' || d.bmn_disamt || ' ' || d.tx_code FROM phbilldetl d JOIN phbill b USING (bmc_slno) WHERE b.ip_no = 'IP' || @pt", "pt", pt))
    End Function

    ''' <summary>
    ''' With tax mode off, sales tax is 0.00 and the code is NIL despite the 10% given; with basis
    ''' P, Hospital() gives code HNPNY.
    ''' </summary>
    <Theory>
    <InlineData("P", 100, 80, "107.27 107.27 0.00 0.00 0.00 NIL")>
    <InlineData("S", 10, 50, "11.00 11.00 0.00 0.00 0.00 NIL")>
    Public Sub PharmacyLineWithIPTaxModeOffTakesTheMrpBasisAndTheNilTax(ByVal mrpBasis As String, ByVal mrp As Decimal, ByVal purchaseRate As Decimal, ByVal expected As String)
        Assert.Equal(expected, TransferPharmacyLine(Hospital(taxMode:="N", mrpBasis:=mrpBasis), mrp, purchaseRate, 10, 0, 0))
    End Sub

    ''' <summary>
    ''' With MRP 100 and a 20% co-payment, N takes 20% of 90 after a discount of 10, giving 18, and
    ''' G takes 20% of 100. D takes the co-payment first, so the 10% discount falls on 80, giving 8
    ''' and an amount of 92.
    ''' </summary>
    <Theory>
    <InlineData("N", 10, "100.00 90.00 0.00 18.00 10.00 T")>
    <InlineData("G", 10, "100.00 90.00 0.00 20.00 10.00 T")>
    <InlineData("G", 0, "100.00 100.00 0.00 20.00 0.00 T")>
    <InlineData("D", 10, "100.00 92.00 0.00 20.00 8.00 T")>
    Public Sub PharmacyLineCoPaymentIsReckonedOnWhatTheInsuranceSays(ByVal coPayBasedOn As String, ByVal discount As Decimal, ByVal expected As String)
        Assert.Equal(expected, TransferPharmacyLine(Hospital(), 100, 50, 0, discount, 20, coPayBasedOn))
    End Sub

    ''' <summary>
    ''' MRP 10 less 2.9% is 9.71, and 25% of that is 2.4275, which VAT (hospital HYNNV) rounds to
    ''' 2.43 and GST (H1) truncates to 2.42.
    ''' </summary>
    <Theory>
    <InlineData("V", "10.00 9.71 2.43 0.00 0.29 T")>
    <InlineData("Y", "10.00 9.71 2.42 0.00 0.29 T")>
    Public Sub PharmacyLineTaxIsRoundedForVatAndTruncatedToAnEvenFigureForGst(ByVal gst As String, ByVal expected As String)
        Assert.Equal(expected, TransferPharmacyLine(Hospital(gst:=gst), 10, 5, 25, 2.9D, 0))
    End Sub

End Class
