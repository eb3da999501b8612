Namespace Cylaza.Sysatro.CAS.Domain
    Public Class InPatientBLL
        ''' <summary>The outlets of the head office.</summary>
        Public Function GetOutletIp(ByVal hoCode As Object) As DataTable
            ' The head office code is bound as given; the test fixture's outlet OU1 belongs to
            ' HO1.
            Return GetTable("SELECT OU_CODE FROM outlet WHERE HO_CODE = @p0", hoCode)
        End Function
    End Class
End Namespace
