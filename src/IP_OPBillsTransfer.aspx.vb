Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.IO
Public Class IP_OPBillsTransfer
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' This and _genFunc are two separate GenFunction instances, used interchangeably below for
    ''' session checks, client scripts, date parsing and logging.
    ''' </summary>
    Private _genFun As New GenFunction
    ''' <summary>
    ''' Shared scratch table that every query below overwrites. The search, the three detail buttons
    ''' and the lab-line reload inside the transfer all reuse it, so its contents are only
    ''' meaningful right after the assignment that filled it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds the visit rows returned for the patient since the admission date;
    ''' btnPatientSearch_Click turns them into the quoted visit list and the OP insurance serial.
    ''' </summary>
    Private visitDt As New DataTable
    Private _ipAdmissionBLL As New Cylaza.Mediware.CAS.Domain.IPAdmissionBLL
    Private _BillBLL As New BillingBLL
    Private _genFunc As New GenFunction
    ''' <summary>
    ''' Ptno, PtName, ipno, Count and Due live only for the current request because ASP.NET builds a
    ''' new page object per request. Any value a later postback needs (patient number, admission
    ''' number, codes) is copied into a hidden field instead.
    ''' </summary>
    Dim Ptno As String = ""
    Dim PtName As String = ""
    Dim ipno As String = ""
    Dim Count As Integer = 0
    Dim Due As String = ""
    ''' <summary>
    ''' Starts as a single quote so the search loop can build a quoted, comma-separated list. With
    ''' visits 101 and 102 it becomes '101','102'; with no visits the closing quote alone turns it
    ''' into ''.
    ''' </summary>
    Dim VisitNumbers As String = "'"
    ''' <summary>
    ''' First lab bill serial of the search result. It picks which bill's lines fill the lower lab
    ''' grid on the initial search.
    ''' </summary>
    Dim LabBillSlNo As String = ""
    Dim PhBillSlNo As String = ""
    Dim admDate As DateTime
    ''' <summary>
    ''' Overwritten with each ticked lab row's serial inside btnChangeInsurance_Click. It is then
    ''' used to reload that bill's detail lines.
    ''' </summary>
    Dim bmcSlNo As String = ""
    Dim InsSlno As String = ""
    ''' <summary>
    ''' Counts ticked rows across the lab, pharmacy, advance and consultation grids in one transfer
    ''' attempt. Zero means nothing is saved and a warning is shown instead.
    ''' </summary>
    Dim CheckedCount As Integer = 0
    ''' <summary>
    ''' Number of decimal places for the hospital, set in Page_Load on every request.
    ''' CalculateDetailAmount uses it for every FormatNumber, Math.Round and truncation, so it must
    ''' be loaded before any pharmacy line is recalculated.
    ''' </summary>
    Dim decimalCount As New Decimal
#Region "Page Level Events"

    ''' <summary>
    ''' Runs on first load and on every postback. The decimal count is re-read each time because the
    ''' field does not survive between requests, while the pharmacy settings are read only on first
    ''' load because their hidden fields post back with the form.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        ' Re-runs the client tab and pagination setup on every request, since each postback
        ' re-renders the grids and the client-side state must be applied again.
        _genFun.RunScript(Me, "Tabsetting();", False)
        _genFunc.RunScript(Me, "$('#Loading').css('display', 'none');", True)
        _genFun.RunScript(Page, " setPageNation();ApplyClass();")
        Dim objBLL As New HospitalBLL
        Dim Criteria As New Cylaza.Mediware.CAS.Core.Criteria
        Dim objSettings As New SettingsBLL
        Dim HospitalSettings As Cylaza.Mediware.CAS.Core.HospitalSettingsDto = objSettings.GetHospitalSettings()
        ' Takes the first hospital record from an empty-criteria query; the next line needs that
        ' record to exist to read HospitalDecimal.
        Dim daohospital As HospitalDto = objBLL.Retrieve(Criteria).ElementAtOrDefault(0)
        decimalCount = Convert.ToDecimal(daohospital.HospitalDecimal)
        ' Mirrors the decimal count into a hidden field, because the pharmacy MRP truncation in
        ' btnChangeInsurance_Click reads hidDecimalcount rather than the field.
        hidDecimalcount.Value = decimalCount
        If Not IsPostBack Then
            Dim objBill As New PharmacyBLL
            ' This local dt shadows the class field for the rest of the block; it holds the
            ' hospital's pharmacy configuration row for the session's hospital code.
            Dim dt As DataTable = objBill.GetHospital(Session("HoCode"))
            If dt.Rows.Count > 0 Then
                ' hdnIPTaxMode "N" makes transferred pharmacy lines carry the nil tax code with a
                ' tax-inclusive MRP. "Y" lets CalculateDetailAmount compute tax, and any other
                ' value gives zero tax in both places.
                hdnIPTaxMode.Value = dt.Rows(0)("MHC_PHTAXCALCINPATIENTMODE").ToString()
                hdnNillTaxCode.Value = dt.Rows(0)("MHC_NILTXCODE").ToString()
                ' IIf evaluates both branches, so the row value is read even when it is DBNull;
                ' DBNull falls back to "N". Only "P" and "S" trigger an MRP recalculation in the
                ' nil-tax pharmacy path.
                hidMrpcalbasedon.Value = IIf(IsDBNull(dt.Rows(0)("Mhc_Ipmrpcalcbasedon")), "N", dt.Rows(0)("Mhc_Ipmrpcalcbasedon"))
                ' "Y" lets a recalculated MRP below the purchase rate stand; any other value falls
                ' back to the tax-inclusive MRP in that case.
                hidAllowlessprate.Value = IIf(IsDBNull(dt.Rows(0)("Mhc_Allowprofitrlessprate")), "N", dt.Rows(0)("Mhc_Allowprofitrlessprate"))
                ' hidGst "V" rounds tax amounts, "Y" truncates them and splits them into SGST and
                ' CGST, and anything else leaves tax unrounded with no split.
                hidGst.Value = IIf(IsDBNull(dt.Rows(0)("Mhc_Gst")), "N", dt.Rows(0)("Mhc_Gst"))
            End If
            ' Binds empty tables so every grid renders blank before any patient is chosen.
            LoadData()
            ' When the page is opened from the admission screen (ReqType=Adm) or from OP credit
            ' (from=OPCredit), the patient number comes from the query string and the search runs
            ' at once. The grids are therefore filled on first load.
            If Request("ReqType") = "Adm" Then
                txtPatientID.Value = Request("Ptno")

                btnPatientSearch_Click(sender, e)
            ElseIf Request("from") = "OPCredit" Then
                txtPatientID.Value = Request("Ptno")
                btnPatientSearch_Click(sender, e)
            End If
        End If
    End Sub

#End Region

#Region "Page Level Methods"
    ''' <summary>
    ''' Clears all six grids by binding them to one empty DataTable and returns focus to the patient
    ''' box. It is used on first load and after a successful transfer.
    ''' </summary>
    Public Sub LoadData()
        Dim Dt As New DataTable
        rptLabTop.DataSource = Dt
        rptLabbottom.DataSource = Dt
        rptPharmTop.DataSource = Dt
        rptPharmBottom.DataSource = Dt
        rptAdv.DataSource = Dt
        rptLabTop.DataBind()
        rptLabbottom.DataBind()
        rptPharmTop.DataBind()
        rptPharmBottom.DataBind()
        rptAdv.DataBind()
        rptConsultation.DataSource = Dt
        rptConsultation.DataBind()
        rptBotConsulation.DataSource = Dt
        rptBotConsulation.DataBind()
        txtPatientID.Focus()
    End Sub

    ''' <summary>
    ''' Validates the patient in a fixed order (exists, admitted, not in death register, not
    ''' stop-blocked), then loads admission codes, demographics, the visit list and all grids. Each
    ''' rejection shows a warning, clears the name, sex and age labels and exits before any grid is
    ''' rebound.
    ''' </summary>
    Protected Sub btnPatientSearch_Click(sender As Object, e As EventArgs) Handles btnPatientSearch.Click
        ' Local variable that shadows the class field. It ends up holding the insurance serial of
        ' the last visit row whose Ins_Slno is not null, or "" if none has one.
        Dim InsSlno As String
        Try
            Ptno = txtPatientID.Value
            ' The typed number is normalised by PatientNumberConvert and written back to both the
            ' textbox and hdnPatNo. btnTransfer_Click compares the two to catch a number edited
            ' after the search.
            Ptno = (New PatientBLL).PatientNumberConvert(Ptno.Trim())
            txtPatientID.Value = Ptno
            hdnPatNo.Value = Ptno
            PtName = _ipAdmissionBLL.GetPatientName(Ptno)
            ' An empty name from GetPatientName is treated as "patient not found".
            If PtName = "" Then
                _genFunc.RunScript(Me, "ShowError('Warning','No such patient number is available')", True)
                txtPatientID.Focus()
                txtname.InnerText = ""
                txtsex.InnerText = ""
                txtage.InnerText = ""
                Exit Sub
            End If
            ' CheckPatientAdmittedStatus returns "N" for a patient who is not admitted; any other
            ' value is used as the admission number. It is kept in hdnIpno for the transfer and
            ' for the tax-required lookup in CalculateDetailAmount.
            ipno = _BillBLL.CheckPatientAdmittedStatus(Ptno)
            hdnIpno.Value = ipno
            If ipno = "N" Then
                _genFunc.RunScript(Me, "ShowError('Warning','Patient not admitted')", True)
                txtPatientID.Focus()
                txtname.InnerText = ""
                txtsex.InnerText = ""
                txtage.InnerText = ""
                Exit Sub
            End If
            ' Admission row for the IP number. Its date, parsed from dd/MM/yyyy into admDate,
            ' bounds the visit search below, and its bed, scheme, rc, insurance and bed-change
            ' codes go into hidden fields that overwrite the visit values on every transferred
            ' bill.
            dt = _ipAdmissionBLL.GetOPTransferData(ipno)
            If dt.Rows.Count > 0 Then
                Dim admDateText As String = dt.Rows(0)("IPD_DATE").ToString()
                _genFun.ConvertToDate(admDateText, admDate, "dd/MM/yyyy")
                hdBedCode.Value = dt.Rows(0)("bd_code").ToString
                hdScCode.Value = dt.Rows(0)("sc_code").ToString
                hdRcCode.Value = dt.Rows(0)("rc_code").ToString
                hdInsSlno.Value = dt.Rows(0)("ins_slno").ToString
                hdBdcNo.Value = dt.Rows(0)("BDC_NO").ToString
                hdnTaxRqd.Value = dt.Rows(0)("IPC_TAXREQ").ToString
            Else
                ' With no admission row, tax is treated as not required, so transferred lab
                ' headers and lines carry zero tax; admDate also stays at its default value for
                ' the visit query.
                hdnTaxRqd.Value = "N"
            End If

            ' A positive count from the death register check blocks the patient entirely.
            Count = _ipAdmissionBLL.RmBlockCheckDeath(Ptno)
            If Count > 0 Then
                _genFunc.RunScript(Me, "ShowError('Warning','Already entered in death register cannot enter')", True)
                txtPatientID.Focus()
                txtname.InnerText = ""
                txtsex.InnerText = ""
                txtage.InnerText = ""
                Exit Sub
            Else
                ' A blocked-patient row always shows its reason, but only Ptc_Stop = "Y" stops the
                ' search; otherwise the warning is shown and loading continues.
                dt = _ipAdmissionBLL.CheckBlockedPatient(Ptno)
                If dt.Rows.Count > 0 Then
                    ' JavaScriptStringEncode escapes quotes and line breaks in the reason so it
                    ' cannot end the JavaScript string literal passed to ShowError.
                    _genFunc.RunScript(Me, "ShowError('Warning','" & System.Web.HttpUtility.JavaScriptStringEncode(dt.Rows(0)("reason").ToString) & "')", True)
                    If dt.Rows(0)("Ptc_Stop").ToString = "Y" Then
                        txtPatientID.Focus()
                        Exit Sub
                    End If
                End If
            End If
            Dim objBill1 As New OPBillBLL()
            ' The pharmacy due check runs only when the due-alert parameter is "Y". A due other
            ' than "0" is only a warning and does not stop the search.
            Dim DueShow = objBill1.DueAlertParameter()
            If DueShow = "Y" Then
                Due = _ipAdmissionBLL.CheckPharmacyDuePatient(Ptno, Session("HoCode").ToString)
                If Due <> "0" Then
                    _genFunc.RunScript(Me, "ShowError('Warning','This patient already having a due of " & Due & "' )", True)
                End If
            End If

            dt = _ipAdmissionBLL.GetPatientDataOpTransfer(Ptno)
            If dt.Rows.Count > 0 Then
                ' Joins the salutation alias and the name with a dot, then collapses a doubled
                ' dot. An alias "Mr." plus name "X" gives "Mr..X", which becomes "Mr.X"; an alias
                ' without a dot keeps the single separator.
                txtname.InnerText = Replace(dt.Rows(0)("SAC_ALIAS").ToString() + "." + dt.Rows(0)("ptc_ptname").ToString(), "..", ".")
                ' Sex codes M, F, T and O map to labels; any other code leaves the label with
                ' whatever text it had before.
                If dt.Rows(0)("ptc_sex").ToString = "M" Then
                    txtsex.InnerText = "Male"
                ElseIf dt.Rows(0)("ptc_sex").ToString = "F" Then
                    txtsex.InnerText = "Female"
                ElseIf dt.Rows(0)("ptc_sex") = "T" Then
                    txtsex.InnerText = "Transgender"
                ElseIf dt.Rows(0)("PTC_SEX") = "O" Then
                    txtsex.InnerText = "Others"
                End If
                txtage.InnerText = dt.Rows(0)("age").ToString
            Else
                _genFunc.RunScript(Me, "ShowError('Warning','Data not found')", True)
                txtPatientID.Focus()
                txtname.InnerText = ""
                txtsex.InnerText = ""
                txtage.InnerText = ""
                Exit Sub
            End If

            InsSlno = ""
            ' Builds the quoted visit list from every visit since admission. Only the first row
            ' skips the separator, so visits 101, 102 and 103 give '101','102','103'. The list is
            ' stored in hdnVisitNumbers because the transfer can pass it on when chkAllReq is
            ' ticked.
            visitDt = _ipAdmissionBLL.GetVisitNumbers(Ptno, admDate)
            If visitDt.Rows.Count > 0 Then
                For VisitCount As Integer = 0 To visitDt.Rows.Count - 1
                    If VisitCount = 0 Then
                        VisitNumbers += visitDt.Rows(VisitCount)("vsc_slno").ToString
                    Else
                        VisitNumbers = VisitNumbers + "','" + visitDt.Rows(VisitCount)("vsc_slno").ToString
                    End If
                    If Not IsDBNull(visitDt.Rows(VisitCount)("Ins_Slno")) Then
                        InsSlno = visitDt.Rows(VisitCount)("Ins_Slno").ToString
                    End If
                Next
                VisitNumbers += "'"
            Else
                VisitNumbers += "'"
            End If
            hdnVisitNumbers.Value = VisitNumbers
            ' hdOpInsSlno records whether any OP visit carried insurance; together with hdInsSlno
            ' it decides whether btnTransfer_Click asks for confirmation.
            hdOpInsSlno.Value = InsSlno
            ' Lab bill headers for the patient, admission and visit list. The lower grid is filled
            ' with the lines of the first header only, and the user can switch bills with
            ' btnLabDetail.
            dt = _ipAdmissionBLL.GetLabDataOpTransfer(Ptno, ipno, VisitNumbers)
            rptLabTop.DataSource = dt
            rptLabTop.DataBind()
            If dt.Rows.Count > 0 Then
                LabBillSlNo = dt.Rows(0)("BMC_SLNO").ToString
            End If
            dt = _ipAdmissionBLL.GetLabBillDetlOpTransfer(LabBillSlNo)
            rptLabbottom.DataSource = dt
            rptLabbottom.DataBind()
            ' Pharmacy follows the same pattern as lab: headers bound to the upper grid, lines of
            ' the first header bound to the lower grid.
            dt = _ipAdmissionBLL.GetPharmacyDataOpTransfer(Ptno, ipno, VisitNumbers)
            rptPharmTop.DataSource = dt
            rptPharmTop.DataBind()
            If dt.Rows.Count > 0 Then
                PhBillSlNo = dt.Rows(0)("BMC_SLNO").ToString
            End If
            dt = _ipAdmissionBLL.GetPharmacyBillDetlOpTransfer(PhBillSlNo)
            rptPharmBottom.DataSource = dt
            rptPharmBottom.DataBind()
            Dim ConslNo As String = ""
            ' Consultation follows the same pattern, keyed by Rpc_Slno instead of BMC_SLNO.
            dt = _ipAdmissionBLL.GetConsultationDataOpTransfer(Ptno, ipno, VisitNumbers)
            rptConsultation.DataSource = dt
            rptConsultation.DataBind()
            If dt.Rows.Count > 0 Then
                ConslNo = dt.Rows(0)("Rpc_Slno").ToString
            End If
            dt = _ipAdmissionBLL.GetConsultationDetlOpTransfer(ConslNo)
            rptBotConsulation.DataSource = dt
            rptBotConsulation.DataBind()
            ' Advances are looked up by patient number only, without the admission or visit
            ' filters used for the bills.
            dt = _ipAdmissionBLL.GetAdvanceDataOpTransfer(Ptno)
            rptAdv.DataSource = dt
            rptAdv.DataBind()

            dt = Nothing
            ' Pagination is re-applied because the grids were just rebound.
            _genFun.RunScript(Page, "setPageNation();")
        Catch ex As Exception
            _genFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            _genFunc.RunScript(Me, "ShowError('Error','Data cannot be loaded');", True)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for the transfer. It checks that a patient number is present and unchanged since
    ''' the search, then decides between an insurance confirmation on the client and an immediate
    ''' save.
    ''' </summary>
    Protected Sub btnTransfer_Click(sender As Object, e As EventArgs) Handles btnTransfer.Click
        Try
            If txtPatientID.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning', 'Please enter patient number');", False)
                txtPatientID.Focus()
                Exit Sub
            End If
            ' hdnPatNo was set by the last successful search, so a mismatch means the grids belong
            ' to a different patient than the one now typed in.
            If Not hdnPatNo.Value = txtPatientID.Value Then
                _genFun.RunScript(Me, "ShowError('Warning', 'Patient details does not match with patient ID');", False)
                txtPatientID.Focus()
                Exit Sub
            End If
            ' If either the admission or any OP visit has an insurance serial, a client
            ' confirmation dialog is shown and nothing is saved here. Otherwise
            ' btnChangeInsurance_Click is called directly and saves in this same request.
            If Not hdOpInsSlno.Value = "" Or Not hdInsSlno.Value = "" Then
                _genFun.RunScript(Me, "ShowConfirmationDialog();", False)
            Else
                btnChangeInsurance_Click(sender, e)
            End If
        Catch ex As Exception
            _genFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the lower lab grid with the lines of the bill serial held in hidSlno. The script
    ''' re-applies lab styling and pagination after the partial refresh.
    ''' </summary>
    Protected Sub btnLabDetail_Click(sender As Object, e As EventArgs) Handles btnLabDetail.Click
        dt = _ipAdmissionBLL.GetLabBillDetlOpTransfer(hidSlno.Value)
        rptLabbottom.DataSource = dt
        rptLabbottom.DataBind()
        _genFun.RunScript(Page, "ApplyClassLab(); setPageNation();")
    End Sub

    ''' <summary>
    ''' Same as the lab detail handler for pharmacy lines; the script also re-selects tab1 so the
    ''' pharmacy tab stays visible after the postback.
    ''' </summary>
    Protected Sub btnPharmDetail_Click(sender As Object, e As EventArgs) Handles btnPharmDetail.Click
        dt = _ipAdmissionBLL.GetPharmacyBillDetlOpTransfer(hidSlno.Value)
        rptPharmBottom.DataSource = dt
        rptPharmBottom.DataBind()
        _genFun.RunScript(Page, "$('#tab1').click();ApplyClassPharm();")
    End Sub

    ''' <summary>
    ''' Same as the lab detail handler for consultation lines; the script re-selects tab4.
    ''' </summary>
    Protected Sub btnConsulationDetail_Click(sender As Object, e As EventArgs) Handles btnConsulationDetail.Click
        dt = _ipAdmissionBLL.GetConsultationDetlOpTransfer(hidSlno.Value)
        rptBotConsulation.DataSource = dt
        rptBotConsulation.DataBind()
        _genFun.RunScript(Page, "$('#tab4').click();ApplyClassConsultation();")
    End Sub

    ''' <summary>
    ''' Builds four lists from the ticked rows of the lab, pharmacy, advance and consultation grids
    ''' and saves them together in one SaveOpBillTransfer call. Headers come from hidden inputs
    ''' rendered in each grid row, while detail lines are re-read from the database by bill serial.
    ''' </summary>
    Protected Sub btnChangeInsurance_Click(sender As Object, e As EventArgs) Handles btnChangeInsurance.Click
        Try
            Dim pharmData As New DataTable
            Dim billMastList As New List(Of billMastDto)
            Dim Advances As New List(Of IPAdvanceDTO)
            Dim opTransfer As New List(Of OPBillTransferDto)

            Dim bmcDto As billMastDto
            Dim pbmcDto As OPBillTransferDto
            Dim advanceDto As IPAdvanceDTO
            Dim receiptList As New List(Of ReceiptDTO)
            Dim receiptItem As ReceiptDTO

            Dim billdtlDto As billdetlDto
            Dim billdtlList As List(Of billdetlDto)
            Dim pbilldtlDto As pbilldetlDto
            Dim pbilldtlList As List(Of pbilldetlDto)
            Dim labCanDate, labChqDate, labEdDate, labExpDate As DateTime
            Dim bmdate As DateTime
            Dim BMD_DATE As DateTime
            Dim phCanDate, phChqDate, phEdDate As DateTime
            Dim itdDocDt As DateTime
            Dim CheqDate, AdvDate As DateTime
            Dim strChequeDate As String

            ' Lab bills: each ticked row becomes a billMastDto. Its fields are copied from the
            ' row's hidden inputs, and the admission's insurance serial, scheme, bed and rc codes
            ' from the hidden fields replace the visit values.
            With rptLabTop
                For i As Integer = 0 To rptLabTop.Items.Count - 1
                    If (CType(.Items(i).FindControl("cbRptLabTopMark"), System.Web.UI.WebControls.CheckBox).Checked = True) Then
                        CheckedCount += 1
                        bmcDto = New billMastDto
                        billdtlList = New List(Of billdetlDto)

                        bmcSlNo = CType(.Items(i).FindControl("hdBmcSlNo"), System.Web.UI.WebControls.HiddenField).Value
                        bmcDto.PT_NO = CType(rptLabTop.Items(i).FindControl("hdLabTopPT_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.SA_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopSA_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PTC_NAME = CType(rptLabTop.Items(i).FindControl("hdLabTopPTC_NAME"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_DISAMT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_DISAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.OU_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopOU_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' The transferred header is dated at the moment of transfer, not at the
                        ' original bill date.
                        bmcDto.BMD_DATE = DateTime.Now
                        bmcDto.BM_NO = CType(rptLabTop.Items(i).FindControl("hdBmNo"), HiddenField).Value
                        bmcDto.BMC_SLNO = bmcSlNo
                        bmcDto.BMN_GROAMT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_GROAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_NETAMT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_NETAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_CANCEL = ""
                        bmcDto.US_CODE = Session("UserCode").ToString
                        bmcDto.IP_NO = hdnIpno.Value
                        bmcDto.BMC_FINYEAR = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_FINYEAR"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' Optional dates are parsed only when the hidden input is non-empty;
                        ' otherwise the DTO keeps its default value for that property.
                        If Not CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_CANDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_CANDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, labCanDate, "dd/MM/yyyy")
                            bmcDto.BMD_CANDATE = labCanDate
                        End If
                        bmcDto.DMC_SLNO = CType(rptLabTop.Items(i).FindControl("hdLabTopDMC_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_CASHTYPE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CASHTYPE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_NAME = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_NAME"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_ACCNO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_ACCNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_CHQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_CHQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, labChqDate, "dd/MM/yyyy")
                            bmcDto.BMD_CHQDATE = labChqDate
                        End If
                        bmcDto.BMC_NO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_ADVAMOUNT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_ADVAMOUNT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_REFUNDOP = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_REFUNDOP"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.RPN_TOTCOPAYMENT = CType(rptLabTop.Items(i).FindControl("hdLabTopRPN_TOTCOPAYMENT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.RPN_PTPAYABLE = CType(rptLabTop.Items(i).FindControl("hdLabTopRPN_PTPAYABLE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.INS_SLNO = hdInsSlno.Value
                        bmcDto.SC_CODE = hdScCode.Value
                        bmcDto.BMN_ROUND = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_ROUND"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_COLLECTED = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_COLLECTED"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.SC_APPLICABLE = CType(rptLabTop.Items(i).FindControl("hdLabTopSC_APPLICABLE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_EDDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_EDDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, labEdDate, "dd/MM/yyyy")
                            bmcDto.BMD_EDDATE = labEdDate
                        End If

                        bmcDto.BMN_CREDIT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_CREDIT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_TRANSFER = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_TRANSFER"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_IPOP = CType(rptLabTop.Items(i).FindControl("hdLabTopBD_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BD_NO = hdBedCode.Value
                        bmcDto.RC_CODE = hdRcCode.Value
                        bmcDto.CU_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopCU_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.DO_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopDO_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PTN_YEARAGE = CType(rptLabTop.Items(i).FindControl("hdLabTopPTN_YEARAGE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PTN_MONTHAGE = CType(rptLabTop.Items(i).FindControl("hdLabTopPTN_MONTHAGE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PTN_DAYAGE = CType(rptLabTop.Items(i).FindControl("hdLabTopPTN_DAYAGE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_DOCODE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_DOCODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PK_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopPK_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PTC_SEX = CType(rptLabTop.Items(i).FindControl("hdLabTopPTC_SEX"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_ADJPAID = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_ADJPAID"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_ADJRECV = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_ADJRECV"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_BALANCE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_BALANCE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_OUTSTAND = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_OUTSTAND"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_PATIENT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_PATIENT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_OUTNETAMT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_OUTNETAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.RH_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopRH_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.CO_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopCO_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.PR_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopPR_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.CN_CODE = CType(rptLabTop.Items(i).FindControl("hdLabTopCN_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_CANUSCODE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CANUSCODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_WESTBILL = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_WESTBILL"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_REMARKS = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_REMARKS"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_OUTCOLL = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_OUTCOLL"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_COLLPRINT = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_COLLPRINT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_CASH = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_CASH"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_CHEQUE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_CHEQUE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMN_CARD = CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_CARD"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_CHQNO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CHQNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_EXPDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptLabTop.Items(i).FindControl("hdLabTopBMD_EXPDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, labExpDate, "dd/MM/yyyy")
                            bmcDto.BMD_EXPDATE = labExpDate
                        End If
                        bmcDto.BMC_CARDNO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CARDNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_CARDNAME = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CARDNAME"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_SAMPLENO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_SAMPLENO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_CONVSLNO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_CONVSLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        bmcDto.BMC_PTCODE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_PTCODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' Audit stamps: the client IP and the server process account name, with
                        ' single quotes doubled. The module is marked "WEBIP" and the hospital
                        ' code comes from the session.
                        bmcDto.BMC_MACHINE = _genFun.GetClientIPAddress()
                        bmcDto.BMC_OSUSER = Environment.UserName.Replace("'", "''")
                        bmcDto.BMC_MODULE = "WEBIP"
                        bmcDto.MH_CODE = Session("HoCode").ToString
                        bmcDto.BMC_NATIONALITY = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_NATIONALITY"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_INHOUSE = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_INHOUSE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        bmcDto.BMC_MOBILENO = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_MOBILENO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        ' Header tax is copied only when the admission requires tax, otherwise it
                        ' is zero. Convert.ToDecimal throws on an empty or non-numeric value, and
                        ' the outer Catch turns that into the "cannot be saved" message.
                        If hdnTaxRqd.Value = "Y" Then
                            bmcDto.BMN_TOTTAX = Convert.ToDecimal(CType(rptLabTop.Items(i).FindControl("hdLabTopBMN_TOTTAX"), System.Web.UI.HtmlControls.HtmlInputHidden).Value)
                        Else
                            bmcDto.BMN_TOTTAX = 0
                        End If
                        bmcDto.BMC_TAXONNET = CType(rptLabTop.Items(i).FindControl("hdLabTopBMC_TAXONNET"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        ' Lab lines are reloaded from the database by the header serial rather
                        ' than taken from the lower grid, so every line of the bill is transferred
                        ' whatever that grid is showing.
                        dt = _ipAdmissionBLL.GetLabBillDetlOpTransfer(bmcSlNo)
                        If dt.Rows.Count > 0 Then
                            For j As Integer = 0 To dt.Rows.Count - 1
                                billdtlDto = New billdetlDto
                                billdtlDto.PD_CODE = dt.Rows(j)("PD_CODE").ToString()
                                billdtlDto.PDN_QTY = dt.Rows(j)("PDN_QTY").ToString()
                                billdtlDto.PDN_RATE = dt.Rows(j)("PDN_RATE").ToString()
                                billdtlDto.BDN_REFUNDOP = dt.Rows(j)("BDN_REFUNDOP").ToString()
                                billdtlDto.RPC_SCHEME = dt.Rows(j)("RPC_SCHEME").ToString()
                                billdtlDto.BMC_CNT = dt.Rows(j)("BMC_CNT").ToString()
                                billdtlDto.BDN_REFUND = dt.Rows(j)("BDN_REFUND").ToString()
                                billdtlDto.RPN_COPAYMENTPER = dt.Rows(j)("RPN_COPAYMENTPER").ToString()
                                billdtlDto.BMN_DISPER = dt.Rows(j)("BMN_DISPER").ToString()
                                billdtlDto.LB_CODE = dt.Rows(j)("LB_CODE").ToString()
                                billdtlDto.DA_CODE = dt.Rows(j)("DA_CODE").ToString()
                                billdtlDto.DC_CODE = dt.Rows(j)("DC_CODE").ToString()
                                billdtlDto.BMC_COLL = dt.Rows(j)("BMC_COLL").ToString()
                                billdtlDto.BMC_SCOLL = dt.Rows(j)("BMC_SCOLL").ToString()
                                billdtlDto.BDN_ACTUAL = dt.Rows(j)("BDN_ACTUAL").ToString()
                                billdtlDto.BDN_REFUNDAMT = dt.Rows(j)("BDN_REFUNDAMT").ToString()
                                If dt.Rows(j)("BMD_COLL").ToString <> "" Then
                                    _genFun.ConvertToDate(dt.Rows(j)("BMD_COLL").ToString(), bmdate, "dd/MM/yyyy hh:mm:ss tt")
                                    billdtlDto.BMD_COLL = dt.Rows(j)("BMD_COLL")
                                End If
                                billdtlDto.BMC_DO_CODE = dt.Rows(j)("BMC_DO_CODE").ToString()
                                billdtlDto.BMN_NETAMT = dt.Rows(j)("BMN_NETAMT").ToString()
                                billdtlDto.BMN_DISAMT = dt.Rows(j)("BMN_DISAMT").ToString()
                                billdtlDto.BMC_PATIENT = dt.Rows(j)("BMC_PATIENT").ToString()
                                billdtlDto.BMC_CANCEL = dt.Rows(j)("BMC_CANCEL").ToString()
                                billdtlDto.RPN_TOTCOPAYMENT = dt.Rows(j)("RPN_COPAYMENT").ToString()
                                billdtlDto.BMC_SLNO = bmcSlNo
                                ' Every transferred lab line is tagged "I" and linked to its
                                ' header through BMC_SLNO.
                                billdtlDto.BMC_CACR = "I"
                                billdtlDto.PK_CODE = dt.Rows(j)("PK_CODE").ToString

                                ' Line tax fields follow the same admission tax flag as the
                                ' header. A null tax code becomes "", and the percentage and
                                ' amount columns must hold numeric text or Convert.ToDecimal
                                ' throws.
                                If hdnTaxRqd.Value = "Y" Then

                                    billdtlDto.BDC_TAXCODE = IIf(IsDBNull(dt.Rows(j)("BDC_TAXCODE")), "", dt.Rows(j)("BDC_TAXCODE").ToString())
                                    billdtlDto.BDN_TAXPER = Convert.ToDecimal(dt.Rows(j)("BDN_TAXPER").ToString())
                                    billdtlDto.BDN_TOTTAX = Convert.ToDecimal(dt.Rows(j)("BDN_TOTTAX").ToString())
                                    billdtlDto.BDN_TAXSPLITPER = Convert.ToDecimal(dt.Rows(j)("BDN_TAXSPLITPER").ToString())
                                Else
                                    billdtlDto.BDC_TAXCODE = ""
                                    billdtlDto.BDN_TAXPER = 0
                                    billdtlDto.BDN_TOTTAX = 0
                                    billdtlDto.BDN_TAXSPLITPER = 0
                                End If


                                billdtlList.Add(billdtlDto)
                            Next
                        End If
                        ' An empty line list is still attached, so a header with no lines is
                        ' transferred on its own.
                        bmcDto.billDetlList = billdtlList
                        billMastList.Add(bmcDto)
                    End If
                Next
            End With
            ' Pharmacy bills: each ticked row becomes an OPBillTransferDto marked "I" and "IP".
            ' Its lines are rebuilt with a recalculated MRP and amounts instead of the stored
            ' values.
            With rptPharmTop
                For i As Integer = 0 To rptPharmTop.Items.Count - 1
                    If (CType(.Items(i).FindControl("cbRptPharmacyTop"), System.Web.UI.WebControls.CheckBox).Checked = True) Then
                        CheckedCount += 1
                        pbmcDto = New OPBillTransferDto
                        pbmcDto.BMC_CACR = "I"
                        pbmcDto.BMC_IPOP = "IP"

                        pbmcDto.PT_NO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopPT_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.SA_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopSA_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.HOC_PTNAME = CType(rptPharmTop.Items(i).FindControl("hdPharmTopHOC_PTNAME"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.DO_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopDO_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.CU_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopCU_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_DISPER = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_DISPER"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.OU_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopOU_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BD_CODE = hdBedCode.Value
                        _genFun.ConvertToDate(CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_DATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, BMD_DATE, "dd/MM/yyyy")
                        pbmcDto.BMD_DATE = DateTime.Now
                        pbmcDto.BM_NO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBM_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_SLNO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.PC_CNTRCODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopPC_CNTRCODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_GRAMT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_GRAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_NETAMT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_NETAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_CANCEL = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_CANCEL"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_CLOSE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_CLOSE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_COLLECTED = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_COLLECTED"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_BALANCE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_BALANCE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_ADJPAID = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_ADJPAID"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_ADJRECV = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_ADJRECV"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.US_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopUS_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_DISAMT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_DISAMT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_PATIENT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_PATIENT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_OUTSTAND = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_OUTSTAND"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.IP_NO = hdnIpno.Value
                        pbmcDto.BMC_FINYEAR = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_FINYEAR"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.MRC_SLNO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopMRC_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_CANDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_CANDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, phCanDate, "dd/MM/yyyy")
                            pbmcDto.BMD_CANDATE = phCanDate
                        End If
                        pbmcDto.DMC_SLNO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopDMC_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        pbmcDto.DA_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopDA_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_CASHTYPE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_CASHTYPE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_NAME = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_NAME"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_ACCNO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_ACCNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_CHQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_CHQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, phChqDate, "dd/MM/yyyy")
                            pbmcDto.BMD_CHQDATE = phChqDate
                        End If
                        pbmcDto.BMC_NO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_NO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_ADVAMOUNT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_ADVAMOUNT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_MRETAMTOP = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_MRETAMTOP"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.INS_SLNO = hdInsSlno.Value
                        pbmcDto.SC_CODE = hdScCode.Value
                        pbmcDto.RPN_PTPAYABLE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopRPN_PTPAYABLE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.RPN_FINALPTPAYABLE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopRPN_FINALPTPAYABLE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMN_CREDIT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMN_CREDIT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.RPN_TOTCOPAYMENT = CType(rptPharmTop.Items(i).FindControl("hdPharmTopRPN_TOTCOPAYMENT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_EDDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMD_EDDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, phEdDate, "dd/MM/yyyy hh:mm:ss tt")
                            pbmcDto.BMD_EDDATE = phEdDate
                        End If

                        pbmcDto.BMC_TRANSFER = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_TRANSFER"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_CONVSLNO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_CONVSLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.MH_CODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopMH_CODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' The session user replaces the user code copied from the row a few lines
                        ' earlier, so the transfer is attributed to the current user.
                        pbmcDto.US_CODE = Session("UserCode").ToString
                        pbmcDto.BMC_MACHINE = _genFun.GetClientIPAddress()
                        pbmcDto.BMC_OSUSER = Environment.UserName.Replace("'", "''")
                        pbmcDto.BMC_MODULE = "WEBIP"
                        pbmcDto.PTC_SEX = CType(rptPharmTop.Items(i).FindControl("hdPharmTopPTC_SEX"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_NATIONALITY = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_NATIONALITY"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_PTCODE = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_PTCODE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        pbmcDto.BMC_MOBILENO = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_MOBILENO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        Dim bmcSlNo As String = CType(rptPharmTop.Items(i).FindControl("hdPharmTopBMC_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' The bill's lines are re-read from the database by serial, so the whole
                        ' bill moves regardless of the lower pharmacy grid.
                        pharmData = _ipAdmissionBLL.GetPharmacyBillDetlOpTransfer(bmcSlNo)
                        pbilldtlList = New List(Of pbilldetlDto)
                        If pharmData.Rows.Count > 0 Then
                            ' Scratch table that defines the column names CalculateDetailAmount
                            ' reads and writes. Columns added by name alone are String typed, so
                            ' the amounts written back are stored as text; the row is created from
                            ' it but never added to it.
                            Dim dtitem As New DataTable
                            dtitem.Columns.Add("ItemCode")
                            dtitem.Columns.Add("Breakable")
                            dtitem.Columns.Add("BreakQty")
                            dtitem.Columns.Add("Stockable")
                            dtitem.Columns.Add("SaleType")
                            dtitem.Columns.Add("MedPack")
                            dtitem.Columns.Add("MedStrip")
                            dtitem.Columns.Add("SaleQty")
                            dtitem.Columns.Add("Qty")
                            dtitem.Columns.Add("Loose")
                            dtitem.Columns.Add("MRP")
                            dtitem.Columns.Add("Disc%")
                            dtitem.Columns.Add("Co%")
                            dtitem.Columns.Add("Salesperc")
                            dtitem.Columns.Add("Cessperc")
                            dtitem.Columns.Add("Sgstper")
                            dtitem.Columns.Add("Insured")
                            dtitem.Columns.Add("Taxonnet")
                            dtitem.Columns.Add("DiscAmt")
                            dtitem.Columns.Add("CoPayAmt")
                            dtitem.Columns.Add("TaxAmount")
                            dtitem.Columns.Add("Cessamt")
                            dtitem.Columns.Add("Net")
                            dtitem.Columns.Add("Gross")
                            dtitem.Columns.Add("ChTax")
                            dtitem.Columns.Add("CrTax")
                            dtitem.Columns.Add("ChCess")
                            dtitem.Columns.Add("CrCess")
                            dtitem.Columns.Add("SgstCh")
                            dtitem.Columns.Add("SgstCr")
                            dtitem.Columns.Add("CgstCh")
                            dtitem.Columns.Add("CgstCr")

                            For k As Integer = 0 To pharmData.Rows.Count - 1
                                pbilldtlDto = New pbilldetlDto
                                Dim TaxAmt As Double = 0
                                Dim ItemMrp As Double = 0
                                Dim OrgMrp As Double = 0
                                Dim MrpWithTax As Double = 0
                                Dim CalcMrp As Double = 0
                                Dim FormattedMrp, FormattedOrgMrp, FormattedTaxMrp As Decimal
                                ' Nil-tax mode: the line is saved under the hospital's nil tax
                                ' code at 0%, keeping its real tax code in PBC_ACTTXCODE, and its
                                ' MRP is grossed up by the sale tax. With ITN_MRP 100 and
                                ' TXN_SALPER 12, TaxAmt is 12 and MrpWithTax is 112, which is the
                                ' MRP used unless a "P" or "S" recalculation applies.
                                If hdnIPTaxMode.Value = "N" Then
                                    TaxAmt = Val(pharmData.Rows(k)("ITN_MRP")) * pharmData.Rows(k)("TXN_SALPER") / 100
                                    MrpWithTax = Val(pharmData.Rows(k)("ITN_MRP")) + TaxAmt
                                    OrgMrp = Val(pharmData.Rows(k)("ITN_ORIGINALMRP"))
                                    ItemMrp = MrpWithTax
                                    If hidMrpcalbasedon.Value = "P" Then
                                        ' Division binds tighter than subtraction here. With MRP
                                        ' 100, PRATE 56 and tax 12: 56/1.12 = 50, 100-50 = 50,
                                        ' 50*0.12 = 6, so CalcMrp is 112-6 = 106. That is not
                                        ' below the purchase rate, so 106 becomes both ItemMrp and
                                        ' OrgMrp.
                                        CalcMrp = MrpWithTax - (Val(pharmData.Rows(k)("ITN_MRP")) - Val(pharmData.Rows(k)("ITN_PRATE")) / ((100 + Val(pharmData.Rows(k)("TXN_SALPER"))) * 0.01)) * pharmData.Rows(k)("TXN_SALPER") * 0.01
                                        ' A recalculated MRP below the purchase rate is used only
                                        ' when hidAllowlessprate is "Y"; otherwise the
                                        ' tax-inclusive MRP and the stored original MRP are kept.
                                        If CalcMrp < Val(pharmData.Rows(k)("ITN_PRATE")) Then
                                            If hidAllowlessprate.Value = "Y" Then
                                                ItemMrp = CalcMrp
                                                OrgMrp = CalcMrp
                                            Else
                                                ItemMrp = MrpWithTax
                                                OrgMrp = Val(pharmData.Rows(k)("ITN_ORIGINALMRP"))
                                            End If
                                        Else
                                            ItemMrp = CalcMrp
                                            OrgMrp = CalcMrp
                                        End If
                                    ElseIf hidMrpcalbasedon.Value = "S" Then
                                        ' With MRP 100, PRATE 56 and tax 12, this gives 100 + (56
                                        ' - 56/1.12) = 100 + 6 = 106; the same purchase-rate check
                                        ' as the "P" branch follows.
                                        CalcMrp = Val(pharmData.Rows(k)("ITN_MRP")) + (Val(pharmData.Rows(k)("ITN_PRATE")) - Val(pharmData.Rows(k)("ITN_PRATE")) / ((100 + Val(pharmData.Rows(k)("TXN_SALPER"))) * 0.01))
                                        If CalcMrp < Val(pharmData.Rows(k)("ITN_PRATE")) Then
                                            If hidAllowlessprate.Value = "Y" Then
                                                ItemMrp = CalcMrp
                                                OrgMrp = CalcMrp
                                            Else
                                                ItemMrp = MrpWithTax
                                                OrgMrp = Val(pharmData.Rows(k)("ITN_ORIGINALMRP"))
                                            End If
                                        Else
                                            ItemMrp = CalcMrp
                                            OrgMrp = CalcMrp
                                        End If
                                    End If
                                    pbilldtlDto.TX_CODE = hdnNillTaxCode.Value
                                    pbilldtlDto.TXN_SALPER = "0"
                                    pbilldtlDto.PBC_ACTTXCODE = pharmData.Rows(k)("TX_CODE").ToString
                                    pbilldtlDto.BMN_SALETAX = 0
                                    pbilldtlDto.BDN_CGSTPER = 0
                                    pbilldtlDto.BDN_SGSTPER = 0
                                Else
                                    pbilldtlDto.TX_CODE = pharmData.Rows(k)("TX_CODE").ToString()
                                    pbilldtlDto.TXN_SALPER = pharmData.Rows(k)("TXN_SALPER").ToString()
                                    pbilldtlDto.BMN_SALETAX = Convert.ToDecimal(pharmData.Rows(k)("BMN_SALETAX").ToString())
                                    pbilldtlDto.BDN_CGSTPER = Convert.ToDecimal(pharmData.Rows(k)("BDN_CGSTPER").ToString())
                                    pbilldtlDto.BDN_SGSTPER = Convert.ToDecimal(pharmData.Rows(k)("BDN_SGSTPER").ToString())
                                    TaxAmt = Val(pharmData.Rows(k)("ITN_MRP")) * pharmData.Rows(k)("Txn_Salper") / 100
                                    MrpWithTax = Val(pharmData.Rows(k)("ITN_MRP")) + TaxAmt
                                    ' TaxAmt is reused here as the divisor (100 + tax% +
                                    ' cess%)/100, no longer as a tax amount.
                                    TaxAmt = (100 + pharmData.Rows(k)("Txn_Salper") + pharmData.Rows(k)("Pbn_Cessper")) / 100
                                    ItemMrp = Math.Truncate(MrpWithTax / TaxAmt * 10 ^ Val(hidDecimalcount.Value)) / 10 ^ Val(hidDecimalcount.Value)
                                    OrgMrp = Val(pharmData.Rows(k)("ITN_MRP"))
                                End If
                                If pharmData.Rows(k)("ITC_MRPTYPE").ToString() = "N" Then
                                    FormattedMrp = FormatNumber(ItemMrp, CInt(hidDecimalcount.Value))
                                    FormattedOrgMrp = FormatNumber(OrgMrp, CInt(hidDecimalcount.Value))
                                    FormattedTaxMrp = FormatNumber(MrpWithTax, CInt(hidDecimalcount.Value))
                                ElseIf pharmData.Rows(k)("ITC_MRPTYPE").ToString() = "B" Then
                                    FormattedMrp = FormatNumber(ItemMrp * Convert.ToDecimal(pharmData.Rows(k)("ITN_PACK")) * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                    FormattedOrgMrp = FormatNumber(OrgMrp * Convert.ToDecimal(pharmData.Rows(k)("ITN_PACK")) * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                    FormattedTaxMrp = FormatNumber(MrpWithTax * Convert.ToDecimal(pharmData.Rows(k)("ITN_PACK")) * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                Else
                                    FormattedMrp = FormatNumber(ItemMrp * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                    FormattedOrgMrp = FormatNumber(OrgMrp * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                    FormattedTaxMrp = FormatNumber(MrpWithTax * Convert.ToDecimal(pharmData.Rows(k)("ITN_STRIP")), CInt(hidDecimalcount.Value))
                                End If
                                ' The saved line MRP is the unscaled ItemMrp as text, whichever
                                ' MRP type the item has.
                                pbilldtlDto.ITN_MRP = CStr(ItemMrp)
                                Dim drowitem As DataRow
                                ' Fills one scratch row with the line's quantities, pack sizes,
                                ' percentages and the recalculated MRP. CalculateDetailAmount
                                ' reads these by column name, so the names must match the columns
                                ' added above.
                                drowitem = dtitem.NewRow
                                drowitem("Itemcode") = pharmData.Rows(k)("It_Code").ToString
                                drowitem("Breakable") = pharmData.Rows(k)("Itc_Breakable").ToString
                                drowitem("Breakqty") = pharmData.Rows(k)("Itn_Breakqty").ToString
                                drowitem("Stockable") = pharmData.Rows(k)("Mcc_Stockable").ToString
                                drowitem("Saletype") = pharmData.Rows(k)("Bdc_Saletype").ToString
                                drowitem("Medpack") = pharmData.Rows(k)("Itn_Pack").ToString
                                drowitem("Medstrip") = pharmData.Rows(k)("Itn_Strip").ToString
                                drowitem("Qty") = pharmData.Rows(k)("Bdn_Qty").ToString
                                drowitem("Loose") = pharmData.Rows(k)("Bdn_Loose").ToString
                                drowitem("Mrp") = ItemMrp
                                drowitem("Disc%") = pharmData.Rows(k)("Bmn_Disper").ToString
                                drowitem("Co%") = pharmData.Rows(k)("Rpn_Copaymentper").ToString
                                drowitem("Salesperc") = pharmData.Rows(k)("Txn_Salper").ToString
                                drowitem("Cessperc") = pharmData.Rows(k)("Pbn_Cessper").ToString
                                drowitem("Sgstper") = pharmData.Rows(k)("Bdn_Sgstper").ToString
                                drowitem("Insured") = pharmData.Rows(k)("Rpc_Scheme").ToString
                                drowitem("Taxonnet") = pharmData.Rows(k)("Bdc_Taxonnet").ToString
                                ' Writes DiscAmt, CoPayAmt, TaxAmount, Net and the charge/credit
                                ' splits back into drowitem. Any failure inside is logged and
                                ' rethrown, so the whole transfer stops with the save error.
                                CalculateDetailAmount(drowitem)
                                pbilldtlDto.BDC_CANCEL = pharmData.Rows(k)("BDC_CANCEL").ToString
                                pbilldtlDto.ITC_DOCTYPE = pharmData.Rows(k)("ITC_DOCTYPE").ToString
                                pbilldtlDto.IT_CODE = pharmData.Rows(k)("IT_CODE").ToString
                                pbilldtlDto.ITC_SLNO = pharmData.Rows(k)("ITC_SLNO").ToString
                                pbilldtlDto.ITC_DOCNO = pharmData.Rows(k)("ITC_DOCNO").ToString
                                pbilldtlDto.ITC_BATCHNO = pharmData.Rows(k)("ITC_BATCHNO").ToString
                                pbilldtlDto.BDN_QTY = pharmData.Rows(k)("BDN_QTY").ToString
                                pbilldtlDto.BDN_LOOSE = pharmData.Rows(k)("BDN_LOOSE").ToString
                                If Not IsDBNull(pharmData.Rows(k)("ITD_EXPDATE")) Then
                                    pbilldtlDto.ITD_EXPDATE = pharmData.Rows(k)("ITD_EXPDATE")
                                End If
                                If Not IsDBNull(pharmData.Rows(k)("ITD_DOCDT")) Then
                                    _genFun.ConvertToDate(pharmData.Rows(k)("ITD_DOCDT").ToString(), itdDocDt, "dd/MM/yyyy hh:mm:ss tt")
                                    pbilldtlDto.ITD_DOCDT = pharmData.Rows(k)("ITD_DOCDT")
                                End If
                                pbilldtlDto.ITN_PRATE = pharmData.Rows(k)("ITN_PRATE").ToString
                                pbilldtlDto.ITN_STRIP = pharmData.Rows(k)("ITN_STRIP").ToString
                                pbilldtlDto.SU_CODE = pharmData.Rows(k)("SU_CODE").ToString
                                pbilldtlDto.ITN_PACK = pharmData.Rows(k)("ITN_PACK").ToString
                                pbilldtlDto.MCC_STOCKABLE = pharmData.Rows(k)("MCC_STOCKABLE").ToString
                                pbilldtlDto.MCC_BATCHRQD = pharmData.Rows(k)("MCC_BATCHRQD").ToString
                                ' The line amount, copay, discount and sale tax come from the
                                ' recalculated row, not from the stored bill. BMN_SALETAX set
                                ' earlier in the taxed or nil-tax branch is overwritten below by
                                ' the computed TaxAmount.
                                pbilldtlDto.BDN_AMOUNT = drowitem("Net")
                                pbilldtlDto.BDN_QOH = pharmData.Rows(k)("BDN_QOH").ToString
                                pbilldtlDto.BDN_LQOH = pharmData.Rows(k)("BDN_LQOH").ToString
                                pbilldtlDto.ITC_PURTYPE = pharmData.Rows(k)("ITC_PURTYPE").ToString
                                pbilldtlDto.ITC_MRPTYPE = pharmData.Rows(k)("ITC_MRPTYPE").ToString
                                pbilldtlDto.BDN_RETQTY = pharmData.Rows(k)("BDN_RETQTY").ToString
                                pbilldtlDto.BDN_RETLOS = pharmData.Rows(k)("BDN_RETLOS").ToString
                                pbilldtlDto.ITN_ACTMRP = pharmData.Rows(k)("ITN_ACTMRP").ToString
                                pbilldtlDto.BDN_SLNO = pharmData.Rows(k)("BDN_SLNO").ToString
                                pbilldtlDto.ITN_ORIGINALMRP = pharmData.Rows(k)("ITN_ORIGINALMRP").ToString
                                pbilldtlDto.RPN_COPAYMENTPER = pharmData.Rows(k)("RPN_COPAYMENTPER").ToString
                                pbilldtlDto.RPN_COPAYMENT = drowitem("CoPayAmt")
                                pbilldtlDto.RPC_SCHEME = pharmData.Rows(k)("RPC_SCHEME").ToString
                                pbilldtlDto.BMN_DISAMT = drowitem("DiscAmt")
                                pbilldtlDto.BMN_DISPER = pharmData.Rows(k)("bmn_disper").ToString
                                pbilldtlDto.BDC_TAXONNET = pharmData.Rows(k)("BDC_TAXONNET").ToString
                                pbilldtlDto.BMN_SALETAX = drowitem("TaxAmount")
                                pbilldtlList.Add(pbilldtlDto)
                            Next
                        End If
                        pbmcDto.pbilldetlDtoList = pbilldtlList
                        ' Each pharmacy header carries its own line list. A bill whose line query
                        ' returns nothing is sent with an empty list.
                        opTransfer.Add(pbmcDto)
                    End If
                Next
            End With

            ' Advances: each ticked row becomes an IPAdvanceDTO tied to the admission number. It
            ' uses the session's IP counter and hospital code, and several control fields are
            ' blanked.
            With rptAdv
                For j As Integer = 0 To rptAdv.Items.Count - 1
                    If (CType(.Items(j).FindControl("cbAdvanceOpTransfer"), System.Web.UI.WebControls.CheckBox).Checked = True) Then
                        CheckedCount += 1
                        advanceDto = New IPAdvanceDTO
                        advanceDto.ARN_AMOUNT = CType(rptAdv.Items(j).FindControl("hdAdvARN_AMOUNT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.ARC_CRCODE = ""
                        advanceDto.AdvType = CType(rptAdv.Items(j).FindControl("hdAdvARC_TYPE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.CheqNo = CType(rptAdv.Items(j).FindControl("hdAdvARC_CHEQUNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' A missing cheque date is stored as DateTime.MinValue rather than left at
                        ' the default.
                        If CType(rptAdv.Items(j).FindControl("hdAdvARC_CHEQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value <> "" Then
                            _genFun.ConvertToDate(CType(rptAdv.Items(j).FindControl("hdAdvARC_CHEQDATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, CheqDate, "dd/MM/yyyy")
                            advanceDto.CheqDate = CheqDate
                        Else
                            advanceDto.CheqDate = DateTime.MinValue
                        End If

                        If IsNothing(advanceDto.CheqDate) Then
                            strChequeDate = ""
                        End If

                        advanceDto.Bank = CType(rptAdv.Items(j).FindControl("hdAdvARC_BANK"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.Chqref = ""
                        advanceDto.AdvDescription = CType(rptAdv.Items(j).FindControl("hdAdvARC_DESCRIPTION"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.AdvNO = CType(rptAdv.Items(j).FindControl("hdAdvAR_no"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.FinYear = CType(rptAdv.Items(j).FindControl("hdAdvARc_finyear"), System.Web.UI.HtmlControls.HtmlInputHidden).Value

                        advanceDto.IPNO = hdnIpno.Value
                        ' The advance date follows the same rule: parsed as dd/MM/yyyy when
                        ' present, otherwise DateTime.MinValue.
                        If Not CType(rptAdv.Items(j).FindControl("hdAdvARD_DATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            _genFun.ConvertToDate(CType(rptAdv.Items(j).FindControl("hdAdvARD_DATE"), System.Web.UI.HtmlControls.HtmlInputHidden).Value, AdvDate, "dd/MM/yyyy")
                            advanceDto.AdvDate = AdvDate
                        Else
                            advanceDto.AdvDate = DateTime.MinValue
                        End If

                        advanceDto.AdvRefund = CType(rptAdv.Items(j).FindControl("hdAdvARN_REFUND"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.SLNO = CType(rptAdv.Items(j).FindControl("hdAdvAR_SLNO"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.ARC_CANCEL = ""
                        advanceDto.US_CODE = Session("UserCode").ToString()

                        advanceDto.ARC_DISBILLONLY = ""
                        advanceDto.ARN_EXRATE = ""
                        advanceDto.ARC_ENT = CType(rptAdv.Items(j).FindControl("hdAdvARC_ENT"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.CN_CODE = Session("IpCounter").ToString()
                        advanceDto.ARC_TRANSFER = CType(rptAdv.Items(j).FindControl("hdAdvArc_transfer"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.MH_CODE = Session("HoCode").ToString()

                        advanceDto.Balance = CType(rptAdv.Items(j).FindControl("hdAdvBalance"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.Arn_cash = CType(rptAdv.Items(j).FindControl("hdArn_cash"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.Arn_cheque = CType(rptAdv.Items(j).FindControl("hdArn_cheque"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        ' Chqref was blanked above and is now replaced by the row's reference
                        ' value.
                        advanceDto.Chqref = CType(rptAdv.Items(j).FindControl("hdarc_ref"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.Arn_card = CType(rptAdv.Items(j).FindControl("hdArn_card"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.Opc_cardno = CType(rptAdv.Items(j).FindControl("hdopc_cardno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.opc_cardname = CType(rptAdv.Items(j).FindControl("hdopc_cardname"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.opc_cardappcode = CType(rptAdv.Items(j).FindControl("hdopc_cardappcode"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.opd_expdate = CType(rptAdv.Items(j).FindControl("hdopd_expdate"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        If Not CType(rptAdv.Items(j).FindControl("hdopd_expdate"), System.Web.UI.HtmlControls.HtmlInputHidden).Value = "" Then
                            advanceDto.opd_expdate = CType(rptAdv.Items(j).FindControl("hdopd_expdate"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        Else
                            advanceDto.opd_expdate = DateTime.MinValue
                        End If
                        advanceDto.sw_code = CType(rptAdv.Items(j).FindControl("hdSw_Code"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        advanceDto.BKC_code = CType(rptAdv.Items(j).FindControl("hdBKC_Code"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        Advances.Add(advanceDto)
                    End If
                Next
            End With

            ' Consultation receipts carry only the receipt serial plus admission values placed in
            ' other fields: the rc code in Pd_Code, the bed code in Sw_Code and the admission
            ' number in Vsc_SlNo.
            With rptConsultation
                For k As Integer = 0 To rptConsultation.Items.Count - 1
                    ' A ReceiptDTO is created for every row, but only ticked rows are added to the
                    ' list.
                    receiptItem = New ReceiptDTO
                    If (CType(.Items(k).FindControl("cbRptConsultationTop"), System.Web.UI.WebControls.CheckBox).Checked = True) Then
                        CheckedCount += 1
                        receiptItem.Rpc_SlNo = CType(.Items(k).FindControl("hidTopRpc_Slno"), System.Web.UI.HtmlControls.HtmlInputHidden).Value
                        receiptItem.Pd_Code = hdRcCode.Value
                        receiptItem.Sw_Code = hdBedCode.Value
                        receiptItem.Vsc_SlNo = hdnIpno.Value
                        receiptList.Add(receiptItem)
                    End If
                Next
            End With
            ' All four lists go into one SaveOpBillTransfer call together with the admission
            ' number and the tax flag. The quoted visit list is sent only when chkAllReq is
            ' ticked, otherwise "". A False result shows the save error and leaves the grids as
            ' they were.
            If CheckedCount > 0 Then
                If _ipAdmissionBLL.SaveOpBillTransfer(billMastList, opTransfer, Advances, receiptList, hdnIpno.Value, hdnTaxRqd.Value, If(chkAllReq.Checked, hdnVisitNumbers.Value, "")) Then
                    ' On success the grids and patient labels are cleared; when the page was
                    ' opened from the admission screen, the parent's dialog is closed as well.
                    _genFunc.RunScript(Me, "ShowError('Info','Data transferred successfully');", True)
                    LoadData()
                    _genFun.CheckSession()
                    _genFun.RunScript(Me, "Tabsetting();", False)
                    _genFun.RunScript(Page, "setPageNation();")
                    txtPatientID.Value = ""
                    txtname.InnerText = ""
                    txtsex.InnerText = ""
                    txtage.InnerText = ""
                    If Request("ReqType") = "Adm" Then
                        _genFun.RunScript(Me, "window.parent.$('#CallingPageDiv1').dialog('close');", False)
                    End If
                Else
                    _genFunc.RunScript(Me, "ShowError('Error','Data cannot be saved');", True)
                    _genFun.CheckSession()
                    _genFun.RunScript(Me, "Tabsetting();", False)
                    _genFun.RunScript(Page, "setPageNation();")
                End If
            Else
                ' Nothing ticked in any of the four grids: nothing is saved and client scripts are
                ' re-applied so the grids stay usable.
                _genFunc.RunScript(Me, "ShowError('Warning','Please select atleast one row');", True)
                _genFun.CheckSession()
                _genFun.RunScript(Me, "Tabsetting();", False)
                _genFun.RunScript(Page, "setPageNation();")
            End If
        Catch ex As Exception
            _genFunc.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            _genFunc.RunScript(Me, "ShowError('Error','Data cannot be saved');", True)
        End Try
    End Sub
#End Region


#Region "Calculate Details Amount"

    ''' <summary>
    ''' Computes gross, discount, copay, tax, cess, the SGST/CGST split and the charge/credit split
    ''' for one pharmacy line. Inputs come from the named columns of the row it is given, and
    ''' results are written back into that same row. The insurance path is chosen by the admission's
    ''' hidden insurance and scheme fields, and the tax path by hdnIPTaxMode, the tax-required
    ''' parameter and hidGst.
    ''' </summary>
    Private Sub CalculateDetailAmount(Optional ByRef _DtRow As DataRow = Nothing)
        Try
            Dim phQty As Integer = 0
            Dim phSaleQty As Integer
            Dim phBreakQty As Integer
            Dim phLoose As Integer
            Dim phMRP As Decimal
            Dim phItemCode As String = ""
            Dim phBreakable As String
            Dim phMedStrip As Integer
            Dim phMedPack As Integer
            Dim phSalesType As String = ""
            Dim phGrossAmount As Decimal = 0
            Dim phDiscPer As Decimal = 0
            Dim phCoPer As Decimal = 0
            Dim taxper As Decimal = 0
            Dim phDiscAmt As Decimal = 0
            Dim phCoPayamt As Decimal = 0
            Dim phNetGrossAmount As Decimal = 0
            Dim phTaxAmount As Decimal = 0
            Dim phCessPer As Decimal = 0
            Dim phCessAmt As Decimal = 0
            Dim phInsured As String = ""
            Dim phSgst As Decimal = 0
            Dim phSgstAmount As Decimal = 0
            Dim phCgstAmount As Decimal = 0
            Dim Copaybaseon As String
            Dim ChTaxAmount As Decimal
            Dim CrTaxAmount As Decimal
            Dim chargeCessAmount As Decimal
            Dim creditCessAmount As Decimal
            Dim cgstChargeAmount As Decimal
            Dim cgstCreditAmount As Decimal
            Dim sgstChargeAmount As Decimal
            Dim sgstCreditAmount As Decimal

            Dim objPharBLL As PharmacyBLL = New PharmacyBLL
            ' Tax-required flag for the admission. No row means "Y", and a DBNull value means "",
            ' which turns tax off below.
            Dim tbApp As DataTable = objPharBLL.GetTaxRequiredParameter(hdnIpno.Value, "")
            Dim phTaxonNet As String
            Dim taxReq As String
            If tbApp.Rows.Count > 0 Then
                taxReq = CStr(If(IsDBNull(tbApp.Rows(0)("Taxreq")), "", tbApp.Rows(0)("Taxreq")))
            Else
                taxReq = "Y"
            End If

            ' Text columns are converted with CType, so empty or non-numeric text in any numeric
            ' column throws. The error is logged and rethrown in the Catch at the end.
            phItemCode = CType(_DtRow("ItemCode"), String)
            phQty = CType(_DtRow("Qty"), Integer)
            phLoose = CType(_DtRow("Loose"), Integer)
            phMRP = CType(_DtRow("MRP"), Decimal)
            phBreakQty = CType(_DtRow("BreakQty"), Integer)
            phBreakable = CType(_DtRow("Breakable"), String)
            Dim phStockable As String = CType(_DtRow("Stockable"), String)
            phMedStrip = CType(_DtRow("MedStrip"), Integer)
            phMedPack = CType(_DtRow("MedPack"), Integer)
            phSalesType = CType(_DtRow("SaleType"), String)
            phDiscPer = CType(_DtRow("Disc%"), Decimal)
            phCoPer = CType(_DtRow("Co%"), Decimal)
            taxper = CType(_DtRow("Salesperc"), Decimal)
            phCessPer = CType(_DtRow("Cessperc"), Decimal)
            phInsured = CType(_DtRow("Insured"), String)
            phSgst = CType(_DtRow("Sgstper"), Decimal)
            phTaxonNet = CType(_DtRow("Taxonnet"), String)
            If phSalesType = "N" Then
                phSaleQty = phQty
            ElseIf phSalesType = "B" Then
                phSaleQty = phQty * Val(phMedStrip) * Val(phMedPack)
            Else
                phSaleQty = phQty * Val(phMedStrip)
            End If
            ' The insured path runs when the admission has an insurance serial or a scheme code.
            ' It reads how the copay percentage is based: on net ("N" or ""), gross ("G") or the
            ' "D" mode below.
            If hdInsSlno.Value <> "" Or hdScCode.Value <> "" Then
                Dim COPAYMENTDT As DataTable = objPharBLL.GetCoPayDetailsFromPatInsurance(hdInsSlno.Value, Session("HoCode"), hdScCode.Value)
                If COPAYMENTDT Is Nothing Then
                ElseIf COPAYMENTDT.Rows.Count > 0 Then
                    Copaybaseon = COPAYMENTDT.Rows(0)("IP_COPERBASEDON").ToString()
                End If


                ' Gross is MRP times whole quantity plus a pro-rata share for loose units, rounded
                ' to the hospital's decimals with digit grouping off so the text converts back to
                ' Decimal. With MRP 10, Qty 3, Loose 2 and BreakQty 10: 30 + 10/10*2 = 32.
                phGrossAmount = FormatNumber(Val(phMRP) * Val(phQty) + If(Val(phLoose) > 0, Val(phMRP) / Val(phBreakQty) * Val(phLoose), 0), decimalCount, , , TriState.False)
                ' Net-based copay: the discount comes off first and the copay is taken on the net.
                ' Discount and copay amounts start at zero, so each is derived from its
                ' percentage. Gross 32 with 10% discount gives 3.20 and net 28.80; a 20% copay
                ' then gives 5.76.
                If Copaybaseon = "N" Or Copaybaseon = "" Then
                    If phGrossAmount > 0 And phDiscPer > 0 And phDiscAmt = 0 Then
                        phDiscAmt = FormatNumber((phGrossAmount * phDiscPer) / 100, decimalCount, , , TriState.False)
                        phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
                    ElseIf phGrossAmount > 0 And phDiscAmt > 0 Then
                        phDiscPer = (phDiscAmt / phGrossAmount) * 100
                        phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
                    Else
                        phDiscAmt = 0
                        phNetGrossAmount = phGrossAmount - phDiscAmt
                    End If
                    If phCoPer > 0 And phGrossAmount > 0 And phNetGrossAmount > 0 And phCoPayamt = 0 Then
                        phCoPayamt = FormatNumber(phNetGrossAmount * (phCoPer / 100), decimalCount, , , TriState.False)
                    ElseIf phCoPayamt > 0 And phGrossAmount > 0 And phNetGrossAmount > 0 Then
                        phCoPer = (phCoPayamt / phNetGrossAmount) * 100
                    End If
                    If phCoPayamt > 0 And phGrossAmount > 0 And phNetGrossAmount > 0 Then
                        phCoPer = (phCoPayamt * 100) / phNetGrossAmount
                    End If
                ElseIf Copaybaseon = "G" Then
                    If phCoPer > 0 And phGrossAmount > 0 And phCoPayamt = 0 Then
                        phCoPayamt = FormatNumber(phGrossAmount * (phCoPer / 100), decimalCount, , , TriState.False)
                    ElseIf phCoPayamt > 0 And phGrossAmount > 0 Then
                        phCoPer = (phCoPayamt / phGrossAmount) * 100
                    End If
                    If phCoPayamt > 0 And phGrossAmount > 0 And phNetGrossAmount > 0 Then
                        phCoPer = (phCoPayamt * 100) / phGrossAmount
                    End If
                    If phDiscPer > 0 And phGrossAmount > 0 And phDiscAmt = 0 Then
                        phDiscAmt = FormatNumber((phGrossAmount * phDiscPer) / 100, decimalCount, , , TriState.False)
                        phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
                    ElseIf phGrossAmount > 0 And phDiscAmt > 0 Then
                        phDiscPer = (phDiscAmt / phGrossAmount) * 100
                        phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
                    Else
                        phDiscAmt = 0
                        phNetGrossAmount = phGrossAmount - phDiscAmt
                    End If
                ElseIf Copaybaseon = "D" Then
                    If phCoPer > 0 And phGrossAmount > 0 And phCoPayamt = 0 Then
                        phCoPayamt = FormatNumber(phGrossAmount * (phCoPer / 100), decimalCount, , , TriState.False)
                    ElseIf phCoPayamt > 0 And phGrossAmount > 0 Then
                        phCoPer = (phCoPayamt / phGrossAmount) * 100
                    End If
                    If phCoPayamt > 0 And phGrossAmount > 0 And phNetGrossAmount > 0 Then
                        phCoPer = (phCoPayamt * 100) / phGrossAmount
                    End If
                    Dim AmountAfter_CashPercent As Decimal = FormatNumber(phGrossAmount - phCoPayamt, decimalCount, , , TriState.False)
                    If phDiscPer > 0 And AmountAfter_CashPercent > 0 And phDiscAmt = 0 Then
                        phDiscAmt = FormatNumber((AmountAfter_CashPercent * phDiscPer) / 100, decimalCount, , , TriState.False)
                    ElseIf AmountAfter_CashPercent > 0 And phDiscAmt > 0 Then
                        phDiscPer = (phDiscAmt / AmountAfter_CashPercent) * 100
                    Else
                        phDiscAmt = 0
                    End If
                    If phGrossAmount > 0 Then
                        phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
                    Else
                        phNetGrossAmount = 0
                    End If
                End If

            Else
                phGrossAmount = FormatNumber(Val(phMRP) * Val(phQty) + If(Val(phLoose) > 0, Val(phMRP) / Val(phBreakQty) * Val(phLoose), 0), decimalCount, , , TriState.False)
                If phGrossAmount > 0 Then
                    If phDiscPer > 0 And phDiscAmt = 0 Then
                        phDiscAmt = FormatNumber((phGrossAmount * phDiscPer) / 100, decimalCount, , , TriState.False)
                    ElseIf phDiscAmt > 0 Then
                        phDiscPer = (phDiscAmt / phGrossAmount) * 100
                    Else
                        phDiscAmt = 0
                        phDiscPer = 0
                    End If

                End If
                phNetGrossAmount = FormatNumber(phGrossAmount - phDiscAmt, decimalCount, , , TriState.False)
            End If

            ' Tax is computed only when the IP tax mode and the admission's tax flag are both "Y".
            ' It is taken on net when Taxonnet is "Y", otherwise on gross, and cess is added only
            ' when there is tax. Net 28.80 at 12% gives 3.456, and a 1% cess gives 0.288.
            If hdnIPTaxMode.Value = "Y" And taxReq = "Y" Then
                If phTaxonNet = "Y" Then
                    phTaxAmount = phNetGrossAmount * taxper / 100
                    If phTaxAmount > 0 Then
                        phCessAmt = phNetGrossAmount * phCessPer / 100
                    End If
                Else
                    phTaxAmount = phGrossAmount * taxper / 100
                    If phTaxAmount > 0 Then
                        phCessAmt = phGrossAmount * phCessPer / 100
                    End If
                End If
            Else
                phTaxAmount = 0
                phCessAmt = 0
            End If

            If hidGst.Value = "V" Then         ''Vat Round
                phTaxAmount = Math.Round(CDbl(phTaxAmount), CInt(decimalCount))
                phCessAmt = Math.Round(CDbl(phCessAmt), CInt(decimalCount))
            ElseIf hidGst.Value = "Y" Then         ''Truncate for GSt
                phTaxAmount = Math.Truncate(phTaxAmount * (10 ^ decimalCount)) / (10 ^ decimalCount)
                Dim scaledTax As Double = phTaxAmount * (10 ^ decimalCount)
                scaledTax = Math.Round(scaledTax, CInt(decimalCount))
                If scaledTax Mod 2 <> 0 Then
                    phTaxAmount = phTaxAmount + (1 / (10 ^ decimalCount))
                End If
            End If

            ' The SGST share is the tax times the SGST percentage, rounded, and CGST is the
            ' remainder, so the two always add up to the tax. Tax 3.46 at 50% gives 1.73 each.
            ' With a zero SGST percentage both shares stay zero.
            If hidGst.Value = "Y" Then
                If phSgst > 0 Then
                    phSgstAmount = FormatNumber(phTaxAmount * phSgst / 100, decimalCount, , , TriState.False)
                    phCgstAmount = phTaxAmount - phSgstAmount
                End If
            Else
                phSgstAmount = 0
                phCgstAmount = 0
            End If

            ' For an insured line the patient is charged the copay percentage of each tax
            ' component, rounded, and the insurer is credited the remainder. Tax 3.46 with a 20%
            ' copay gives a 0.69 charge and a 2.77 credit.
            If phInsured = "Y" Then
                sgstChargeAmount = phSgstAmount * phCoPer / 100
                sgstChargeAmount = Math.Round(sgstChargeAmount, CInt(decimalCount))
                sgstCreditAmount = phSgstAmount - sgstChargeAmount
                cgstChargeAmount = phCgstAmount * phCoPer / 100
                cgstChargeAmount = Math.Round(cgstChargeAmount, CInt(decimalCount))
                cgstCreditAmount = phCgstAmount - cgstChargeAmount
                ChTaxAmount = phTaxAmount * phCoPer / 100
                chargeCessAmount = phCessAmt * phCoPer / 100
                ChTaxAmount = Math.Round(ChTaxAmount, CInt(decimalCount))
                CrTaxAmount = phTaxAmount - ChTaxAmount
                chargeCessAmount = Math.Round(chargeCessAmount, CInt(decimalCount))
                creditCessAmount = phCessAmt - chargeCessAmount
            ElseIf hdInsSlno.Value <> "" Or hdScCode.Value <> "" Then
                ChTaxAmount = FormatNumber(phTaxAmount, decimalCount, , , TriState.False)
                CrTaxAmount = FormatNumber(0, decimalCount)
                chargeCessAmount = FormatNumber(phCessAmt, decimalCount, , , TriState.False)
                creditCessAmount = FormatNumber(0, decimalCount)
                sgstChargeAmount = phSgstAmount
                cgstChargeAmount = phCgstAmount
                sgstCreditAmount = 0
                cgstCreditAmount = 0
            Else
                ChTaxAmount = FormatNumber(phTaxAmount, decimalCount, , , TriState.False)
                CrTaxAmount = FormatNumber(0, decimalCount)
                chargeCessAmount = FormatNumber(phCessAmt, decimalCount, , , TriState.False)
                creditCessAmount = FormatNumber(0, decimalCount)
                sgstChargeAmount = phSgstAmount
                cgstChargeAmount = phCgstAmount
                sgstCreditAmount = 0
                cgstCreditAmount = 0
            End If

            ' Results are written back into the caller's row; since the scratch columns are String
            ' typed, these decimals are stored as text. The caller reads Net, CoPayAmt, DiscAmt
            ' and TaxAmount into the transferred line.
            _DtRow("DiscAmt") = phDiscAmt
            _DtRow("CoPayAmt") = phCoPayamt
            _DtRow("TaxAmount") = phTaxAmount
            _DtRow("Cessamt") = phCessAmt
            _DtRow("Net") = phNetGrossAmount
            _DtRow("Gross") = phGrossAmount
            _DtRow("ChTax") = ChTaxAmount
            _DtRow("CrTax") = CrTaxAmount
            _DtRow("ChCess") = chargeCessAmount
            _DtRow("CrCess") = creditCessAmount
            _DtRow("SgstCh") = sgstChargeAmount
            _DtRow("SgstCr") = sgstCreditAmount
            _DtRow("CgstCh") = cgstChargeAmount
            _DtRow("CgstCr") = cgstCreditAmount
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            ' Rethrows after logging so the transfer handler's Catch reports the save failure
            ' instead of continuing with incomplete amounts.
            Throw
        End Try
    End Sub

#End Region
End Class
