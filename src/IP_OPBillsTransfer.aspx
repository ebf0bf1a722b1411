<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="IP_OPBillsTransfer.aspx.vb" Inherits="IP_OPBillsTransfer" %>

<!DOCTYPE html>
<html>
<head runat="server">
    <title>OP bills transfer</title>
    <style>
        body { font-family: sans-serif; font-size: 13px; }
        .tabs a { display: inline-block; padding: 4px 10px; border: 1px solid #999; cursor: pointer; }
        .tabs a.active { background: #ddd; }
        table.list { border-collapse: collapse; margin: 6px 0; }
        table.list td, table.list th { border: 1px solid #ccc; padding: 2px 6px; }
        table.top tbody tr { cursor: pointer; }
        tr.selected { background: #ffe9a8; }
        #lblMessage.Warning, #lblMessage.Error { color: #b00; }
        #lblMessage.Info { color: #070; }
        #Loading { position: fixed; top: 0; right: 0; background: #ffc; padding: 4px; }
    </style>
    <script src="Scripts/jquery.min.js"></script>
    <script>
        function ShowError(type, message) { $('#lblMessage').attr('class', type).text(message); }
        function ShowConfirmationDialog() {
            if (confirm('The OP visits or the admission carry insurance. Transfer the selected rows to the admission?')) $('#btnChangeInsurance').click();
        }
        function ShowDetail(button, slno) { $('#hidSlno').val(slno); $('#' + button).click(); }
        function Tabsetting() { $('#tab0').click(); }
        $(document).on('click', '.tabs a', function () {
            $('.tabs a').removeClass('active'); $(this).addClass('active');
            $('.pane').hide(); $('#' + $(this).data('pane')).show();
            return false;
        });
        // Ten rows a page in each list, with a link for each page under it.
        function setPageNation() {
            $('table.list').each(function () {
                var rows = $(this).find('tbody tr'), pager = $(this).next('.pager').empty();
                for (var p = 0; rows.length > 10 && p * 10 < rows.length; p++)
                    $('<a href="#">' + (p + 1) + '</a>').data('p', p).appendTo(pager).after(' ').click(function () { rows.hide().slice($(this).data('p') * 10).slice(0, 10).show(); return false; });
                rows.hide().slice(0, 10).show();
            });
        }
        // The row whose lines are shown below a list is marked: the first one after a search, the clicked one after that.
        function ApplyClass() { $('table.top').each(function () { $(this).find('tbody tr').removeClass('selected').first().addClass('selected'); }); }
        function MarkRow(table) { $(table + ' tbody tr').removeClass('selected').filter(function () { return $(this).data('slno') == $('#hidSlno').val(); }).addClass('selected'); }
        function ApplyClassLab() { MarkRow('#tblLabTop'); }
        function ApplyClassPharm() { MarkRow('#tblPharmTop'); }
        function ApplyClassConsultation() { MarkRow('#tblConsultation'); }
        function CloseWindow() {
            if (window.parent !== window && window.parent.$) window.parent.$('#CallingPageDiv1').dialog('close'); else window.close();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="Loading">Loading...</div>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <h3>OP bills transfer</h3>
                <div id="lblMessage"></div>
                Patient No <input type="text" id="txtPatientID" runat="server" />
                <asp:Button ID="btnPatientSearch" runat="server" Text="Search" />
                <span id="txtsaltn" runat="server"></span> Name: <span id="txtname" runat="server"></span>
                Sex: <span id="txtsex" runat="server"></span> Age: <span id="txtage" runat="server"></span>
                <input type="hidden" id="hdnTaxRqd" runat="server" />
                <input type="hidden" id="hidPatNo" runat="server" />
                <asp:HiddenField ID="hdnIpno" runat="server" />
                <asp:HiddenField ID="hdnPatNo" runat="server" />
                <asp:HiddenField ID="hdnVisitNumbers" runat="server" />
                <asp:HiddenField ID="hdPhBillSlno" runat="server" />
                <asp:HiddenField ID="hdBedCode" runat="server" />
                <asp:HiddenField ID="hdScCode" runat="server" />
                <asp:HiddenField ID="hdRcCode" runat="server" />
                <asp:HiddenField ID="hdInsSlno" runat="server" />
                <asp:HiddenField ID="hdOpInsSlno" runat="server" />
                <asp:HiddenField ID="hdBdcNo" runat="server" />
                <input type="hidden" id="hidDecimalcount" runat="server" />
                <input type="hidden" id="hdnIPTaxMode" runat="server" />
                <input type="hidden" id="hdnNillTaxCode" runat="server" />
                <input type="hidden" id="hidMrpcalbasedon" runat="server" />
                <input type="hidden" id="hidAllowlessprate" runat="server" />
                <input type="hidden" id="hidGst" runat="server" />
                <input type="hidden" id="hidSlno" runat="server" />
                <div class="tabs">
                    <a id="tab0" data-pane="paneLab">Lab bills</a><a id="tab1" data-pane="panePharm">Pharmacy bills</a><a id="tab2" data-pane="paneAdv">Advances</a><a id="tab4" data-pane="paneConsultation">Consultation</a>
                </div>
                <div id="paneLab" class="pane">
                    <table id="tblLabTop" class="list top">
                        <thead><tr><th></th><th>Bill No</th><th>Date</th><th>Net amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptLabTop" runat="server"><ItemTemplate>
                        <tr data-slno='<%# Eval("BMC_SLNO") %>' onclick="ShowDetail('btnLabDetail', $(this).data('slno'))">
                            <td onclick="event.stopPropagation()"><asp:CheckBox ID="cbRptLabTopMark" runat="server" /></td>
                            <td><%# Eval("BM_NO") %></td><td><%# Eval("BMD_DATE", "{0:dd/MM/yyyy}") %></td><td><%# Eval("BMN_NETAMT") %></td>
                            <asp:HiddenField ID="hdBmcSlNo" runat="server" Value='<%# Eval("BMC_SLNO") %>' />
                            <asp:HiddenField ID="hdBmNo" runat="server" Value='<%# Eval("BM_NO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPT_NO" value='<%# Eval("PT_NO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopSA_CODE" value='<%# Eval("SA_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPTC_NAME" value='<%# Eval("PTC_NAME") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_DISAMT" value='<%# Eval("BMN_DISAMT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopOU_CODE" value='<%# Eval("OU_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_GROAMT" value='<%# Eval("BMN_GROAMT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_NETAMT" value='<%# Eval("BMN_NETAMT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_FINYEAR" value='<%# Eval("BMC_FINYEAR") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMD_CANDATE" value='<%# Eval("BMD_CANDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdLabTopDMC_SLNO" value='<%# Eval("DMC_SLNO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CASHTYPE" value='<%# Eval("BMC_CASHTYPE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_NAME" value='<%# Eval("BMC_NAME") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_ACCNO" value='<%# Eval("BMC_ACCNO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMD_CHQDATE" value='<%# Eval("BMD_CHQDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_NO" value='<%# Eval("BMC_NO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_ADVAMOUNT" value='<%# Eval("BMN_ADVAMOUNT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_REFUNDOP" value='<%# Eval("BMN_REFUNDOP") %>' />
                            <input type="hidden" runat="server" id="hdLabTopRPN_TOTCOPAYMENT" value='<%# Eval("RPN_TOTCOPAYMENT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopRPN_PTPAYABLE" value='<%# Eval("RPN_PTPAYABLE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_ROUND" value='<%# Eval("BMN_ROUND") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_COLLECTED" value='<%# Eval("BMN_COLLECTED") %>' />
                            <input type="hidden" runat="server" id="hdLabTopSC_APPLICABLE" value='<%# Eval("SC_APPLICABLE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMD_EDDATE" value='<%# Eval("BMD_EDDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_CREDIT" value='<%# Eval("BMN_CREDIT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_TRANSFER" value='<%# Eval("BMC_TRANSFER") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBD_NO" value='<%# Eval("BD_NO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopCU_CODE" value='<%# Eval("CU_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopDO_CODE" value='<%# Eval("DO_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPTN_YEARAGE" value='<%# Eval("PTN_YEARAGE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPTN_MONTHAGE" value='<%# Eval("PTN_MONTHAGE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPTN_DAYAGE" value='<%# Eval("PTN_DAYAGE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_DOCODE" value='<%# Eval("BMC_DOCODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPK_CODE" value='<%# Eval("PK_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPTC_SEX" value='<%# Eval("PTC_SEX") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_ADJPAID" value='<%# Eval("BMN_ADJPAID") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_ADJRECV" value='<%# Eval("BMN_ADJRECV") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_BALANCE" value='<%# Eval("BMN_BALANCE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_OUTSTAND" value='<%# Eval("BMN_OUTSTAND") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_PATIENT" value='<%# Eval("BMC_PATIENT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_OUTNETAMT" value='<%# Eval("BMN_OUTNETAMT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopRH_CODE" value='<%# Eval("RH_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopCO_CODE" value='<%# Eval("CO_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopPR_CODE" value='<%# Eval("PR_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopCN_CODE" value='<%# Eval("CN_CODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CANUSCODE" value='<%# Eval("BMC_CANUSCODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_WESTBILL" value='<%# Eval("BMC_WESTBILL") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_REMARKS" value='<%# Eval("BMC_REMARKS") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_OUTCOLL" value='<%# Eval("BMN_OUTCOLL") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_COLLPRINT" value='<%# Eval("BMC_COLLPRINT") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_CASH" value='<%# Eval("BMN_CASH") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_CHEQUE" value='<%# Eval("BMN_CHEQUE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_CARD" value='<%# Eval("BMN_CARD") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CHQNO" value='<%# Eval("BMC_CHQNO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMD_EXPDATE" value='<%# Eval("BMD_EXPDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CARDNO" value='<%# Eval("BMC_CARDNO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CARDNAME" value='<%# Eval("BMC_CARDNAME") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_SAMPLENO" value='<%# Eval("BMC_SAMPLENO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_CONVSLNO" value='<%# Eval("BMC_CONVSLNO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_PTCODE" value='<%# Eval("BMC_PTCODE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_NATIONALITY" value='<%# Eval("BMC_NATIONALITY") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_INHOUSE" value='<%# Eval("BMC_INHOUSE") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_MOBILENO" value='<%# Eval("BMC_MOBILENO") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMN_TOTTAX" value='<%# Eval("BMN_TOTTAX") %>' />
                            <input type="hidden" runat="server" id="hdLabTopBMC_TAXONNET" value='<%# Eval("BMC_TAXONNET") %>' />
                        </tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                    <table id="tblLabBottom" class="list">
                        <thead><tr><th>Service</th><th>Qty</th><th>Rate</th><th>Net amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptLabbottom" runat="server"><ItemTemplate>
                        <tr><td><%# Eval("PD_CODE") %></td><td><%# Eval("PDN_QTY") %></td><td><%# Eval("PDN_RATE") %></td><td><%# Eval("BMN_NETAMT") %></td></tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                </div>
                <div id="panePharm" class="pane">
                    <table id="tblPharmTop" class="list top">
                        <thead><tr><th></th><th>Bill No</th><th>Date</th><th>Net amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptPharmTop" runat="server"><ItemTemplate>
                        <tr data-slno='<%# Eval("BMC_SLNO") %>' onclick="ShowDetail('btnPharmDetail', $(this).data('slno'))">
                            <td onclick="event.stopPropagation()"><asp:CheckBox ID="cbRptPharmacyTop" runat="server" /></td>
                            <td><%# Eval("BM_NO") %></td><td><%# Eval("BMD_DATE", "{0:dd/MM/yyyy}") %></td><td><%# Eval("BMN_NETAMT") %></td>
                            <input type="hidden" runat="server" id="hdPharmTopPT_NO" value='<%# Eval("PT_NO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopSA_CODE" value='<%# Eval("SA_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopHOC_PTNAME" value='<%# Eval("HOC_PTNAME") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopDO_CODE" value='<%# Eval("DO_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopCU_CODE" value='<%# Eval("CU_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_DISPER" value='<%# Eval("BMN_DISPER") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopOU_CODE" value='<%# Eval("OU_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMD_DATE" value='<%# Eval("BMD_DATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBM_NO" value='<%# Eval("BM_NO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_SLNO" value='<%# Eval("BMC_SLNO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopPC_CNTRCODE" value='<%# Eval("PC_CNTRCODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_GRAMT" value='<%# Eval("BMN_GRAMT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_NETAMT" value='<%# Eval("BMN_NETAMT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_CANCEL" value='<%# Eval("BMC_CANCEL") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_CLOSE" value='<%# Eval("BMC_CLOSE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_COLLECTED" value='<%# Eval("BMN_COLLECTED") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_BALANCE" value='<%# Eval("BMN_BALANCE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_ADJPAID" value='<%# Eval("BMN_ADJPAID") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_ADJRECV" value='<%# Eval("BMN_ADJRECV") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopUS_CODE" value='<%# Eval("US_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_DISAMT" value='<%# Eval("BMN_DISAMT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_PATIENT" value='<%# Eval("BMC_PATIENT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_OUTSTAND" value='<%# Eval("BMN_OUTSTAND") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_FINYEAR" value='<%# Eval("BMC_FINYEAR") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopMRC_SLNO" value='<%# Eval("MRC_SLNO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMD_CANDATE" value='<%# Eval("BMD_CANDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopDMC_SLNO" value='<%# Eval("DMC_SLNO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopDA_CODE" value='<%# Eval("DA_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_CASHTYPE" value='<%# Eval("BMC_CASHTYPE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_NAME" value='<%# Eval("BMC_NAME") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_ACCNO" value='<%# Eval("BMC_ACCNO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMD_CHQDATE" value='<%# Eval("BMD_CHQDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_NO" value='<%# Eval("BMC_NO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_ADVAMOUNT" value='<%# Eval("BMN_ADVAMOUNT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_MRETAMTOP" value='<%# Eval("BMN_MRETAMTOP") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopRPN_PTPAYABLE" value='<%# Eval("RPN_PTPAYABLE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopRPN_FINALPTPAYABLE" value='<%# Eval("RPN_FINALPTPAYABLE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMN_CREDIT" value='<%# Eval("BMN_CREDIT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopRPN_TOTCOPAYMENT" value='<%# Eval("RPN_TOTCOPAYMENT") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMD_EDDATE" value='<%# Eval("BMD_EDDATE", "{0:dd/MM/yyyy hh:mm:ss tt}") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_TRANSFER" value='<%# Eval("BMC_TRANSFER") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_CONVSLNO" value='<%# Eval("BMC_CONVSLNO") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopMH_CODE" value='<%# Eval("MH_CODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopPTC_SEX" value='<%# Eval("PTC_SEX") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_NATIONALITY" value='<%# Eval("BMC_NATIONALITY") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_PTCODE" value='<%# Eval("BMC_PTCODE") %>' />
                            <input type="hidden" runat="server" id="hdPharmTopBMC_MOBILENO" value='<%# Eval("BMC_MOBILENO") %>' />
                        </tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                    <table id="tblPharmBottom" class="list">
                        <thead><tr><th>Item</th><th>Batch</th><th>Qty</th><th>MRP</th><th>Amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptPharmBottom" runat="server"><ItemTemplate>
                        <tr><td><%# Eval("IT_CODE") %></td><td><%# Eval("ITC_BATCHNO") %></td><td><%# Eval("BDN_QTY") %></td><td><%# Eval("ITN_MRP") %></td><td><%# Eval("BDN_AMOUNT") %></td></tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                </div>
                <div id="paneAdv" class="pane">
                    <table id="tblAdv" class="list">
                        <thead><tr><th></th><th>Advance No</th><th>Date</th><th>Amount</th><th>Balance</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptAdv" runat="server"><ItemTemplate>
                        <tr>
                            <td><asp:CheckBox ID="cbAdvanceOpTransfer" runat="server" /></td>
                            <td><%# Eval("AR_NO") %></td><td><%# Eval("ARD_DATE", "{0:dd/MM/yyyy}") %></td><td><%# Eval("ARN_AMOUNT") %></td><td><%# Eval("BALANCE") %></td>
                            <input type="hidden" runat="server" id="hdAdvARN_AMOUNT" value='<%# Eval("ARN_AMOUNT") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_TYPE" value='<%# Eval("ARC_TYPE") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_CHEQUNO" value='<%# Eval("ARC_CHEQUNO") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_CHEQDATE" value='<%# Eval("ARC_CHEQDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_BANK" value='<%# Eval("ARC_BANK") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_DESCRIPTION" value='<%# Eval("ARC_DESCRIPTION") %>' />
                            <input type="hidden" runat="server" id="hdAdvAR_no" value='<%# Eval("AR_NO") %>' />
                            <input type="hidden" runat="server" id="hdAdvARc_finyear" value='<%# Eval("ARC_FINYEAR") %>' />
                            <input type="hidden" runat="server" id="hdAdvARD_DATE" value='<%# Eval("ARD_DATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdAdvARN_REFUND" value='<%# Eval("ARN_REFUND") %>' />
                            <input type="hidden" runat="server" id="hdAdvAR_SLNO" value='<%# Eval("AR_SLNO") %>' />
                            <input type="hidden" runat="server" id="hdAdvARC_ENT" value='<%# Eval("ARC_ENT") %>' />
                            <input type="hidden" runat="server" id="hdAdvArc_transfer" value='<%# Eval("ARC_TRANSFER") %>' />
                            <input type="hidden" runat="server" id="hdAdvBalance" value='<%# Eval("BALANCE") %>' />
                            <input type="hidden" runat="server" id="hdArn_cash" value='<%# Eval("ARN_CASH") %>' />
                            <input type="hidden" runat="server" id="hdArn_cheque" value='<%# Eval("ARN_CHEQUE") %>' />
                            <input type="hidden" runat="server" id="hdarc_ref" value='<%# Eval("ARC_REF") %>' />
                            <input type="hidden" runat="server" id="hdArn_card" value='<%# Eval("ARN_CARD") %>' />
                            <input type="hidden" runat="server" id="hdopc_cardno" value='<%# Eval("OPC_CARDNO") %>' />
                            <input type="hidden" runat="server" id="hdopc_cardname" value='<%# Eval("OPC_CARDNAME") %>' />
                            <input type="hidden" runat="server" id="hdopc_cardappcode" value='<%# Eval("OPC_CARDAPPCODE") %>' />
                            <input type="hidden" runat="server" id="hdopd_expdate" value='<%# Eval("OPD_EXPDATE", "{0:dd/MM/yyyy}") %>' />
                            <input type="hidden" runat="server" id="hdSw_Code" value='<%# Eval("SW_CODE") %>' />
                            <input type="hidden" runat="server" id="hdBKC_Code" value='<%# Eval("BKC_CODE") %>' />
                        </tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                </div>
                <div id="paneConsultation" class="pane">
                    <table id="tblConsultation" class="list top">
                        <thead><tr><th></th><th>Receipt No</th><th>Date</th><th>Doctor</th><th>Amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptConsultation" runat="server"><ItemTemplate>
                        <tr data-slno='<%# Eval("RPC_SLNO") %>' onclick="ShowDetail('btnConsulationDetail', $(this).data('slno'))">
                            <td onclick="event.stopPropagation()"><asp:CheckBox ID="cbRptConsultationTop" runat="server" /></td>
                            <td><%# Eval("RPC_SLNO") %></td><td><%# Eval("RPD_DATE", "{0:dd/MM/yyyy}") %></td><td><%# Eval("DO_CODE") %></td><td><%# Eval("RPN_AMOUNT") %></td>
                            <input type="hidden" runat="server" id="hidTopRpc_Slno" value='<%# Eval("RPC_SLNO") %>' />
                        </tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                    <table id="tblConsultationBottom" class="list">
                        <thead><tr><th>Service</th><th>Amount</th></tr></thead>
                        <tbody>
                    <asp:Repeater ID="rptBotConsulation" runat="server"><ItemTemplate>
                        <tr><td><%# Eval("PD_CODE") %></td><td><%# Eval("RDN_AMOUNT") %></td></tr>
                    </ItemTemplate></asp:Repeater>
                        </tbody>
                    </table>
                    <div class="pager"></div>
                </div>
                <label><input type="checkbox" id="chkAllReq" runat="server" /> All requests</label>
                <asp:Button ID="btnTransfer" runat="server" Text="Transfer" />
                <input type="submit" id="btnclose" runat="server" value="Close" onclick="CloseWindow(); return false;" />
                <div style="display: none">
                    <asp:Button ID="btnChangeInsurance" runat="server" />
                    <asp:Button ID="btnLabDetail" runat="server" />
                    <asp:Button ID="btnPharmDetail" runat="server" />
                    <asp:Button ID="btnConsulationDetail" runat="server" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <script>Sys.WebForms.PageRequestManager.getInstance().add_beginRequest(function () { $('#Loading').show(); });</script>
    </form>
</body>
</html>
