Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPPettyCashBLL
        Public Function PettyCashPrint(ByVal pccslno As String) As DataTable
            ' Every line of a voucher shares its serial, so one row per line comes back.
            Return GetTable("SELECT PC_NO, PCD_DATE, cashtype, PCC_CANCEL, pcc_desc, totamt FROM petty_cash WHERE PCCSLNO = @p0", pccslno)
        End Function
    End Class
End Namespace
