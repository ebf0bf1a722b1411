Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A lab bill (bill master) with its lines.</summary>
    Public Class billMastDto
        ''' <summary>
        ''' Each property of a type that is not generic goes into labbill as the column of its name.
        ''' Text is sent untyped, so that the column's type reads it, and an empty string becomes
        ''' NULL. A property the table lacks fails the insert and rolls back every bill of the
        ''' transfer.
        ''' </summary>
        Public Property PT_NO As String
        Public Property SA_CODE As String
        Public Property PTC_NAME As String
        Public Property BMN_DISAMT As String
        Public Property OU_CODE As String
        ''' <summary>
        ''' DateTime.MinValue, the value of a date nobody set, is stored as NULL, so BMD_CANDATE,
        ''' BMD_CHQDATE and the others may stay unset.
        ''' </summary>
        Public Property BMD_DATE As DateTime
        Public Property BM_NO As String
        ''' <summary>
        ''' The OP original's serial. The IP copy is written with a new one from slno_seq in its
        ''' place. The DTO keeps this value, which is then used to mark the original transferred; it
        ''' must be a bill that is neither cancelled nor transferred, or the save fails.
        ''' </summary>
        Public Property BMC_SLNO As String
        Public Property BMN_GROAMT As String
        Public Property BMN_NETAMT As String
        ''' <summary>
        ''' Lab bills keep their cancel flag in bmn_cancel. The listing and the marking of a
        ''' transferred bill both test this column, and they must stay alike.
        ''' </summary>
        Public Property BMN_CANCEL As String
        Public Property US_CODE As String
        Public Property IP_NO As String
        Public Property BMC_FINYEAR As String
        Public Property BMD_CANDATE As DateTime
        Public Property DMC_SLNO As String
        Public Property BMC_CASHTYPE As String
        Public Property BMC_NAME As String
        Public Property BMC_ACCNO As String
        Public Property BMD_CHQDATE As DateTime
        Public Property BMC_NO As String
        Public Property BMN_ADVAMOUNT As String
        Public Property BMN_REFUNDOP As String
        Public Property RPN_TOTCOPAYMENT As String
        Public Property RPN_PTPAYABLE As String
        Public Property INS_SLNO As String
        Public Property SC_CODE As String
        Public Property BMN_ROUND As String
        Public Property BMN_COLLECTED As String
        Public Property SC_APPLICABLE As String
        Public Property BMD_EDDATE As DateTime
        Public Property BMN_CREDIT As String
        ''' <summary>
        ''' Written to the IP copy as the page sets it. The marking of the original, not this value,
        ''' decides whether the OP bill counts as transferred.
        ''' </summary>
        Public Property BMC_TRANSFER As String
        Public Property BMC_IPOP As String
        Public Property BD_NO As String
        Public Property RC_CODE As String
        Public Property CU_CODE As String
        Public Property DO_CODE As String
        Public Property PTN_YEARAGE As String
        Public Property PTN_MONTHAGE As String
        Public Property PTN_DAYAGE As String
        Public Property BMC_DOCODE As String
        Public Property PK_CODE As String
        Public Property PTC_SEX As String
        Public Property BMN_ADJPAID As String
        Public Property BMN_ADJRECV As String
        Public Property BMN_BALANCE As String
        Public Property BMN_OUTSTAND As String
        Public Property BMC_PATIENT As String
        Public Property BMN_OUTNETAMT As String
        Public Property RH_CODE As String
        Public Property CO_CODE As String
        Public Property PR_CODE As String
        Public Property CN_CODE As String
        Public Property BMC_CANUSCODE As String
        Public Property BMC_WESTBILL As String
        Public Property BMC_REMARKS As String
        Public Property BMN_OUTCOLL As String
        Public Property BMC_COLLPRINT As String
        Public Property BMN_CASH As String
        Public Property BMN_CHEQUE As String
        Public Property BMN_CARD As String
        Public Property BMC_CHQNO As String
        Public Property BMD_EXPDATE As DateTime
        Public Property BMC_CARDNO As String
        Public Property BMC_CARDNAME As String
        Public Property BMC_SAMPLENO As String
        Public Property BMC_CONVSLNO As String
        Public Property BMC_PTCODE As String
        Public Property BMC_MACHINE As String
        Public Property BMC_OSUSER As String
        Public Property BMC_MODULE As String
        Public Property MH_CODE As String
        Public Property BMC_NATIONALITY As String
        Public Property BMC_INHOUSE As String
        Public Property BMC_MOBILENO As String
        ''' <summary>
        ''' A Decimal goes as a typed number and is never turned into NULL, so an unset tax is
        ''' stored as 0.
        ''' </summary>
        Public Property BMN_TOTTAX As Decimal
        Public Property BMC_TAXONNET As String
        ''' <summary>
        ''' Left out of the insert because its type is generic. Each line is inserted into
        ''' labbilldetl with the new serial. Nothing here makes the save fail and return False.
        ''' </summary>
        Public Property billDetlList As List(Of billdetlDto)
    End Class

End Namespace
