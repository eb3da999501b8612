Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PharmacyStoreBLL
        ''' <summary>The currency and coin names.</summary>
        Public Function GetCurrency() As DataTable
            ' All currency rows; CreateDatabase seeds one, Rupees with Paise.
            Return GetTable("SELECT CURRANCY, COINNOTATION FROM currency")
        End Function
    End Class
End Namespace
