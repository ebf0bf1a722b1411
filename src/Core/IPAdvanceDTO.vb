Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>An advance paid towards an admission.</summary>
    Public Class IPAdvanceDTO
        ''' <summary>
        ''' Each property here that is not of a generic type becomes a column of the INSERT into
        ''' ipadvance. A property whose name the table lacks therefore fails SaveOpBillTransfer, and
        ''' the whole save rolls back.
        ''' </summary>
        Public Property ARN_AMOUNT As String
        Public Property ARC_CRCODE As String
        Public Property AdvType As String
        Public Property CheqNo As String
        ''' <summary>
        ''' DateTime.MinValue is written as NULL, so an unset date stores no date.
        ''' </summary>
        Public Property CheqDate As DateTime
        Public Property Bank As String
        Public Property Chqref As String
        Public Property AdvDescription As String
        ''' <summary>
        ''' Amounts and codes held as text go untyped, so the column's own type reads them. An empty
        ''' string is written as NULL.
        ''' </summary>
        Public Property AdvNO As String
        Public Property FinYear As String
        Public Property IPNO As String
        Public Property AdvDate As DateTime
        Public Property AdvRefund As String
        ''' <summary>
        ''' Matched against opadvance.ar_slno when the OP advance is marked transferred. It is also
        ''' inserted into ipadvance as it stands, because advances get no new serial.
        ''' </summary>
        Public Property SLNO As String
        Public Property ARC_CANCEL As String
        Public Property US_CODE As String
        Public Property ARC_DISBILLONLY As String
        Public Property ARN_EXRATE As String
        Public Property ARC_ENT As String
        Public Property CN_CODE As String
        Public Property ARC_TRANSFER As String
        Public Property MH_CODE As String
        Public Property Balance As String
        Public Property Arn_cash As String
        Public Property Arn_cheque As String
        Public Property Arn_card As String
        Public Property Opc_cardno As String
        Public Property opc_cardname As String
        Public Property opc_cardappcode As String
        Public Property opd_expdate As String
        Public Property sw_code As String
        Public Property BKC_code As String
    End Class

End Namespace
