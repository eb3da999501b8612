Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPAdmissionBLL
        ''' <summary>
        ''' One row per payment line of the advance receipt, each with the receipt's own columns.
        ''' </summary>
        Public Function PrintAdvance(ByVal arslno As String) As DataTable
            ' The inner join returns no rows for a receipt without payment lines; each payment
            ' line repeats the receipt's columns, in the payment table's rowid order.
            Return GetTable("SELECT r.PT_NO, r.PTC_NAME, r.Age, r.add1, r.add2, r.add3, r.add4, r.AR_no, r.DOC_NAME, r.DPC_DESC," &
                " r.BDC_NO, r.NSC_DESC, r.IPD_DATE, r.ARD_DATE, r.IP_NO, r.ARC_DESCRIPTION, r.ARN_AMOUNT, r.USC_ALIAS," &
                " l.cashtype, l.ARC_CHEQUNO, l.ARC_CHEQDATE, l.ARC_CARDNAME, l.total" &
                " FROM advance_receipt r JOIN advance_payment l ON l.ARSLNO = r.ARSLNO WHERE r.ARSLNO = @p0 ORDER BY l.rowid", arslno)
        End Function

        Public Function getirno(ByVal ircslno As String) As DataTable
            ' The receipt fields the discount voucher prints, with every row that has the receipt
            ' serial.
            Return GetTable("SELECT PT_NO, IRD_DATE, IRC_DESC, DM_NO, Billdate, IRN_TOTAL, IRN_DISCOUNT, USC_ALIAS" &
                " FROM ip_receipt WHERE IRCSLNO = @p0", ircslno)
        End Function

        Public Function getbillnumber(ByVal dmcslno As String) As DataTable
            ' The bill amounts for the bill serial; the discount voucher tests show how they reach
            ' the printed columns.
            Return GetTable("SELECT DMN_finalPTPAYABLE, ADVCH, DMN_CREDIT, DMN_RECVD FROM bill WHERE DMCSLNO = @p0", dmcslno)
        End Function
    End Class
End Namespace
