Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A line of a pharmacy bill.</summary>
    Public Class pbilldetlDto
        ''' <summary>
        ''' Each property of a type that is not generic is inserted into phbilldetl as the column of
        ''' its name. There is no serial property here, so the save adds a bmc_slno column holding
        ''' the IP copy's new serial. Empty text becomes NULL.
        ''' </summary>
        Public Property TX_CODE As String
        Public Property TXN_SALPER As String
        Public Property PBC_ACTTXCODE As String
        Public Property BMN_SALETAX As Decimal
        Public Property BDN_CGSTPER As Decimal
        Public Property BDN_SGSTPER As Decimal
        Public Property ITN_MRP As String
        Public Property BDC_CANCEL As String
        Public Property ITC_DOCTYPE As String
        Public Property IT_CODE As String
        Public Property ITC_SLNO As String
        Public Property ITC_DOCNO As String
        Public Property ITC_BATCHNO As String
        Public Property BDN_QTY As String
        Public Property BDN_LOOSE As String
        ''' <summary>
        ''' Dates left at DateTime.MinValue are stored as NULL.
        ''' </summary>
        Public Property ITD_EXPDATE As DateTime
        Public Property ITD_DOCDT As DateTime
        Public Property ITN_PRATE As String
        Public Property ITN_STRIP As String
        Public Property SU_CODE As String
        Public Property ITN_PACK As String
        Public Property MCC_STOCKABLE As String
        Public Property MCC_BATCHRQD As String
        ''' <summary>
        ''' Decimal fields go as typed numbers and are never NULL, so an unset amount or discount is
        ''' stored as 0.
        ''' </summary>
        Public Property BDN_AMOUNT As Decimal
        Public Property BDN_QOH As String
        Public Property BDN_LQOH As String
        Public Property ITC_PURTYPE As String
        Public Property ITC_MRPTYPE As String
        Public Property BDN_RETQTY As String
        Public Property BDN_RETLOS As String
        Public Property ITN_ACTMRP As String
        ''' <summary>
        ''' The line serial that GetPharmacyBillDetlOpTransfer orders the lines by. It is inserted
        ''' as given.
        ''' </summary>
        Public Property BDN_SLNO As String
        Public Property ITN_ORIGINALMRP As String
        Public Property RPN_COPAYMENTPER As String
        Public Property RPN_COPAYMENT As Decimal
        Public Property RPC_SCHEME As String
        Public Property BMN_DISAMT As Decimal
        Public Property BMN_DISPER As String
        Public Property BDC_TAXONNET As String
    End Class

End Namespace
