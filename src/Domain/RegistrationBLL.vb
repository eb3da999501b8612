Namespace Cylaza.Sysatro.CAS.Domain
    Public Class RegistrationBLL
        Public Function GetPANCardDetails(ByVal ptNo As String) As String
            ' "" when no patient matches or PAN_NO is null.
            Return GetValue("SELECT PAN_NO FROM patient WHERE PT_NO = @p0", ptNo)
        End Function
    End Class
End Namespace
