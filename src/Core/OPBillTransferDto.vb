Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A pharmacy bill with its lines.</summary>
    Public Class OPBillTransferDto
        ''' <summary>
        ''' Every property of a type that is not generic is inserted into phbill as the column of
        ''' the same name. An empty string, Nothing or DateTime.MinValue becomes NULL, and other
        ''' text is sent untyped for the column to read. A name the table lacks, or text the column
        ''' cannot parse, makes the whole transfer roll back.
        ''' </summary>
        Public Property BMC_CACR As String
        Public Property BMC_IPOP As String
        Public Property PT_NO As String
        Public Property SA_CODE As String
        Public Property HOC_PTNAME As String
        Public Property DO_CODE As String
        Public Property CU_CODE As String
        Public Property BMN_DISPER As String
        Public Property OU_CODE As String
        Public Property BD_CODE As String
        ''' <summary>
        ''' The dates stay unset (DateTime.MinValue) unless the page fills them, and are then stored
        ''' as NULL.
        ''' </summary>
        Public Property BMD_DATE As DateTime
        Public Property BM_NO As String
        ''' <summary>
        ''' Holds the OP original's serial. The IP copy is inserted with a fresh serial from
        ''' slno_seq, while this value is still used afterwards to mark the original transferred. It
        ''' must therefore keep the OP serial.
        ''' </summary>
        Public Property BMC_SLNO As String
        Public Property PC_CNTRCODE As String
        Public Property BMN_GRAMT As String
        Public Property BMN_NETAMT As String
        ''' <summary>
        ''' The marking of the original requires bmc_cancel not to be 'Y' in the table. A bill
        ''' cancelled after it was listed stops the save.
        ''' </summary>
        Public Property BMC_CANCEL As String
        Public Property BMC_CLOSE As String
        Public Property BMN_COLLECTED As String
        Public Property BMN_BALANCE As String
        Public Property BMN_ADJPAID As String
        Public Property BMN_ADJRECV As String
        Public Property US_CODE As String
        Public Property BMN_DISAMT As String
        Public Property BMC_PATIENT As String
        Public Property BMN_OUTSTAND As String
        Public Property IP_NO As String
        Public Property BMC_FINYEAR As String
        Public Property MRC_SLNO As String
        Public Property BMD_CANDATE As DateTime
        Public Property DMC_SLNO As String
        Public Property DA_CODE As String
        Public Property BMC_CASHTYPE As String
        Public Property BMC_NAME As String
        Public Property BMC_ACCNO As String
        Public Property BMD_CHQDATE As DateTime
        Public Property BMC_NO As String
        Public Property BMN_ADVAMOUNT As String
        Public Property BMN_MRETAMTOP As String
        Public Property INS_SLNO As String
        Public Property SC_CODE As String
        Public Property RPN_PTPAYABLE As String
        Public Property RPN_FINALPTPAYABLE As String
        Public Property BMN_CREDIT As String
        Public Property RPN_TOTCOPAYMENT As String
        Public Property BMD_EDDATE As DateTime
        Public Property BMC_TRANSFER As String
        Public Property BMC_CONVSLNO As String
        Public Property MH_CODE As String
        Public Property BMC_MACHINE As String
        Public Property BMC_OSUSER As String
        Public Property BMC_MODULE As String
        Public Property PTC_SEX As String
        Public Property BMC_NATIONALITY As String
        Public Property BMC_PTCODE As String
        Public Property BMC_MOBILENO As String
        ''' <summary>
        ''' Skipped by the insert because its type is generic. Its lines are inserted into
        ''' phbilldetl one by one under the new serial. It must not be Nothing, or the loop throws
        ''' and the save returns False.
        ''' </summary>
        Public Property pbilldetlDtoList As List(Of pbilldetlDto)
    End Class

End Namespace
