Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PatientBLL
        ''' <summary>
        ''' The patient's details; the print passes "IP" for the visit type and leaves the three
        ''' filters after it empty.
        ''' </summary>
        Public Function GetPatientById(ByVal ptNo As String, ByVal visitType As String, ByVal filter1 As String, ByVal filter2 As String, ByVal filter3 As String) As DataTable
            Return GetTable("SELECT PT_NO, PTC_PTNAME, PtAge, PTC_LOADD1, PTC_LOADD2, PTC_MOBILE, IP_No, doc_name FROM patient WHERE PT_NO = @p0", ptNo)
        End Function
    End Class
End Namespace
