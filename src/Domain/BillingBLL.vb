Namespace Cylaza.Sysatro.CAS.Domain
    Public Class BillingBLL
        ''' <summary>The outlet's name.</summary>
        Public Function GetOutlet(ByVal code As String) As String
            ' Returns "" when no outlet has the code, as GetValue does for an empty result.
            Return GetValue("SELECT OU_NAME FROM outlet WHERE OU_CODE = @p0", code)
        End Function
    End Class
End Namespace
