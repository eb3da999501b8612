Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' One hospital row with its address split over four lines; blank lines are skipped when
    ''' GenFunction joins them.
    ''' </summary>
    Public Class HospitalDto
        Public Property HospitalName As String
        Public Property HospitalAddress1 As String
        Public Property HospitalAddress2 As String
        Public Property HospitalAddress3 As String
        Public Property HospitalAddress4 As String
        ''' <summary>The decimal places of every amount.</summary>
        Public Property HospitalDecimal As Integer
    End Class

    Public Class HospitalBLL
        ''' <summary>
        ''' The criteria is never read: every hospital row is returned, in the order the query
        ''' yields them.
        ''' </summary>
        Public Function Retrieve(ByVal criteria As Core.Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In GetTable("SELECT * FROM hospital").Rows
                ' ToString turns a null text column into ""; HospitalDecimal is converted
                ' implicitly to Integer, so that column must hold a number.
                hospitals.Add(New HospitalDto With {.HospitalName = row("HospitalName").ToString(),
                    .HospitalAddress1 = row("HospitalAddress1").ToString(), .HospitalAddress2 = row("HospitalAddress2").ToString(),
                    .HospitalAddress3 = row("HospitalAddress3").ToString(), .HospitalAddress4 = row("HospitalAddress4").ToString(),
                    .HospitalDecimal = row("HospitalDecimal")})
            Next
            Return hospitals
        End Function
    End Class
End Namespace
