''' <summary>One test a job of the page (../shared/JOBS.md), on the running site.</summary>
Public Class JobTests

    <Fact>
    Public Sub J1_OpensSignedInThroughTheSignIn()
        ' Hospital() with its defaults writes H1: tax mode Y, NIL tax code, MRP basis N, no price
        ' below the purchase rate, GST and 2 decimals, which are the six values checked below.
        Hospital()
        Dim browser As New Browser
        ' Without a sign-in the page sends the browser on to the sign-in, and Address follows
        ' because Take records the last request's URI.
        browser.Open(Browser.Page)
        Assert.Equal("/Login.aspx", browser.Address.AbsolutePath)
        browser.SignIn()
        Assert.Equal("/" & Browser.Page, browser.Address.AbsolutePath)
        Assert.Equal({"Y", "NIL", "N", "N", "Y", "2"}, {"hdnIPTaxMode", "hdnNillTaxCode", "hidMrpcalbasedon", "hidAllowlessprate", "hidGst", "hidDecimalcount"}.Select(Function(id) browser.Text(id)))
        Assert.Empty(browser.Rows("tblLabTop"))
        Assert.Contains("Tabsetting();", browser.Html)
    End Sub

    <Fact>
    Public Sub J2_OpensForAPatientFromTheAdmissionScreenOrOPCredit()
        Dim pt As String = NewPatient()
        Dim browser As New Browser
        ' The query string goes in through the sign-in, and the page comes back with ReqType and
        ' Ptno intact and loads the patient at once.
        browser.SignIn(path:=Browser.Page & "?ReqType=Adm&Ptno=" & pt)
        Assert.Equal("Mr.John", browser.Text("txtname"))
        ' The cookie container keeps the session, so this second way in, from OP credit, needs no
        ' new sign-in.
        browser.Open(Browser.Page & "?from=OPCredit&Ptno=" & pt)
        Assert.Equal("Mr.John", browser.Text("txtname"))
    End Sub

    <Fact>
    Public Sub J3_SearchShowsThePatientAndTheOpenOPBillsSinceTheAdmission()
        Dim pt As String = NewPatient()
        OpBills(pt)
        ' The ID is searched in lower case but shown in upper case, as NewPatient made it.
        Dim browser As Browser = Searched(pt.ToLower())
        Assert.Equal(pt, browser.Text("txtPatientID"))
        ' Sex M shows as Male, and a birth date forty years back gives age 40.
        Assert.Equal({"Mr.John", "Male", "40"}, {browser.Text("txtname"), browser.Text("txtsex"), browser.Text("txtage")})
        ' L0 is on the visit before the admission, L3 is cancelled and L4 already transferred, so
        ' only L1 and L2 are open.
        Assert.Equal({pt & "-L1", pt & "-L2"}, browser.Rows("tblLabTop"))
        Assert.Equal({"CBC", "LFT"}, browser.Rows("tblLabBottom"))
        Assert.Equal({pt & "-PH1", pt & "-PH2"}, browser.Rows("tblPharmTop"))
        Assert.Equal({"PARA"}, browser.Rows("tblPharmBottom"))
        Assert.Equal({pt & "-R1", pt & "-R2"}, browser.Rows("tblConsultation"))
        Assert.Equal({"CONSULT"}, browser.Rows("tblConsultationBottom"))
        Assert.Equal({pt & "-A1"}, browser.Rows("tblAdv"))
    End Sub

    <Fact>
    Public Sub J4_ARowClickShowsThatBillsLinesInItsTab()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Dim browser As Browser = Searched(pt)
        ' hidSlno names the bill whose lines the detail button shows, and every other field is
        ' copied from the page as it stands.
        browser.Click("btnPharmDetail", "hidSlno", pt & "-PH2")
        Assert.Equal({"IBU"}, browser.Rows("tblPharmBottom"))
        Assert.Contains("$('#tab1').click();ApplyClassPharm();", browser.Html)
        browser.Click("btnConsulationDetail", "hidSlno", pt & "-R2")
        Assert.Equal({"REVIEW"}, browser.Rows("tblConsultationBottom"))
        Assert.Contains("$('#tab4').click();ApplyClassConsultation();", browser.Html)
        ' From here Click posts as the UpdatePanel does, so the lab lines and the lab scripts come
        ' back in the partial reply.
        browser.Async = True
        browser.Click("btnLabDetail", "hidSlno", pt & "-L2")
        Assert.Equal({"ESR"}, browser.Rows("tblLabBottom"))
        Assert.Contains("ApplyClassLab(); setPageNation();", browser.Html)
    End Sub

    <Fact>
    Public Sub J5_TransferChecksTheNumberAndAsksFirstWhereThereIsInsurance()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Dim browser As Browser = Searched(pt)
        ' Transfer reads the patient number box again, and an empty number or one unlike the
        ' searched patient stops it with a message.
        Assert.Contains("Please enter patient number", browser.Click("btnTransfer", "txtPatientID", ""))
        Assert.Contains("Patient details does not match with patient ID", browser.Click("btnTransfer", "txtPatientID", pt & "X"))
        ' Insurance on L1's visit makes the transfer ask before writing, and the search is run
        ' again so the page sees it.
        Run("UPDATE opvisit SET ins_slno = 'INS1' WHERE vsc_slno = @pt || '-V1'", "pt", pt)
        browser = Searched(pt)
        Dim box As String = browser.Box(pt & "-L1")
        ' The first click only brings up the confirmation, and nothing is written.
        Assert.Contains("ShowConfirmationDialog();", browser.Click("btnTransfer", box, "on"))
        Assert.Equal("N", Run("SELECT bmc_transfer FROM labbill WHERE bmc_slno = @pt || '-L1'", "pt", pt))
        ' The dialog's button posts from the confirmation reply with the same box ticked and does
        ' the transfer.
        Assert.Contains("Data transferred successfully", browser.Click("btnChangeInsurance", box, "on"))
        Assert.Equal("Y", Run("SELECT bmc_transfer FROM labbill WHERE bmc_slno = @pt || '-L1'", "pt", pt))
    End Sub

    <Fact>
    Public Sub J6_TransferWritesTheTickedRowsIntoTheAdmission()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Dim browser As Browser = Searched(pt)
        ' Ticks L1, PH1, A1 (the first and only advance box), R1 and all the visit's requests, and
        ' a ticked box posts as on.
        browser.Click("btnTransfer", browser.Box(pt & "-L1"), "on", browser.Box(pt & "-PH1"), "on", browser.Box("cbAdvanceOpTransfer", 0), "on", browser.Box(pt & "-R1"), "on", "chkAllReq", "on")
        Assert.Contains("Data transferred successfully", browser.Html)
        Assert.Equal("", browser.Text("txtPatientID"))
        ' L1 brings its two lines and PH1 its one; the IP rows carry the admission's B12 and RC1,
        ' user U1 and counter C1 from the sign-in, and A1's 1000.
        Assert.Equal("2 lab lines, 1 pharmacy lines, 1 advances, 1 receipts, 1 requests", Run(
            "SELECT (SELECT COUNT(*) FROM labbill JOIN labbilldetl USING (bmc_slno) WHERE ip_no = 'IP' || @pt AND bd_no = 'B12' AND us_code = 'U1' AND bmc_module = 'WEBIP') || ' lab lines, ' ||
                    (SELECT COUNT(*) FROM phbill JOIN phbilldetl USING (bmc_slno) WHERE ip_no = 'IP' || @pt AND bmc_ipop = 'IP') || ' pharmacy lines, ' ||
                    (SELECT COUNT(*) FROM ipadvance WHERE ipno = 'IP' || @pt AND cn_code = 'C1' AND arn_amount = 1000) || ' advances, ' ||
                    (SELECT COUNT(*) FROM receipt WHERE ip_no = 'IP' || @pt AND rc_code = 'RC1' AND bd_code = 'B12') || ' receipts, ' ||
                    (SELECT COUNT(*) FROM request WHERE ip_no = 'IP' || @pt) || ' requests'", "pt", pt))
        ' A new search lists only what was left unticked: L2, PH2, R2 and no advance.
        browser = Searched(pt)
        Assert.Equal({pt & "-L2"}, browser.Rows("tblLabTop"))
        Assert.Equal({pt & "-PH2"}, browser.Rows("tblPharmTop"))
        Assert.Equal({pt & "-R2"}, browser.Rows("tblConsultation"))
        Assert.Empty(browser.Rows("tblAdv"))
    End Sub

    <Fact>
    Public Sub J7_CloseClosesThePageOrTheAdmissionScreensDialog()
        Dim pt As String = NewPatient()
        OpBills(pt)
        Dim browser As New Browser
        browser.SignIn(path:=Browser.Page & "?ReqType=Adm&Ptno=" & pt)
        ' When opened from the admission screen, the close button runs CloseWindow instead of
        ' posting back.
        Assert.Matches("onclick=""CloseWindow\(\); return false;""[^>]*id=""btnclose""", browser.Html)
        browser.Click("btnTransfer", browser.Box(pt & "-L2"), "on")
        ' After a transfer here, the reply closes the admission screen's dialog that holds the
        ' page.
        Assert.Contains("window.parent.$('#CallingPageDiv1').dialog('close');", browser.Html)
    End Sub

End Class
