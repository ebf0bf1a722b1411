Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A line of a lab bill.</summary>
    Public Class billdetlDto
        ''' <summary>
        ''' Each property of a type that is not generic becomes a labbilldetl column of that name.
        ''' Empty text is stored as NULL and other text is parsed by the column.
        ''' </summary>
        Public Property PD_CODE As String
        Public Property PDN_QTY As String
        Public Property PDN_RATE As String
        Public Property BDN_REFUNDOP As String
        Public Property RPC_SCHEME As String
        Public Property BMC_CNT As String
        Public Property BDN_REFUND As String
        Public Property RPN_COPAYMENTPER As String
        Public Property BMN_DISPER As String
        Public Property LB_CODE As String
        Public Property DA_CODE As String
        Public Property DC_CODE As String
        Public Property BMC_COLL As String
        Public Property BMC_SCOLL As String
        Public Property BDN_ACTUAL As String
        Public Property BDN_REFUNDAMT As String
        Public Property BMD_COLL As DateTime
        Public Property BMC_DO_CODE As String
        Public Property BMN_NETAMT As String
        Public Property BMN_DISAMT As String
        Public Property BMC_PATIENT As String
        Public Property BMC_CANCEL As String
        Public Property RPN_TOTCOPAYMENT As String
        ''' <summary>
        ''' Replaced by the bill's new serial on insert, so every line joins its IP copy, whatever
        ''' the page put here.
        ''' </summary>
        Public Property BMC_SLNO As String
        Public Property BMC_CACR As String
        Public Property PK_CODE As String
        Public Property BDC_TAXCODE As String
        ''' <summary>
        ''' The tax fields are Decimals. They are always written as numbers, with 0 where unset, and
        ''' never as NULL.
        ''' </summary>
        Public Property BDN_TAXPER As Decimal
        Public Property BDN_TOTTAX As Decimal
        Public Property BDN_TAXSPLITPER As Decimal
    End Class

End Namespace
