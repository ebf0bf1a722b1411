Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A consultation receipt; on a transfer to an admission Vsc_SlNo carries the IP number, Pd_Code the room category and Sw_Code the bed.</summary>
    Public Class ReceiptDTO
        Public Property Rpc_SlNo As String
        Public Property Pd_Code As String
        Public Property Sw_Code As String
        Public Property Vsc_SlNo As String
    End Class

End Namespace
