Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' The filter handed to a Retrieve call; an empty one asks for every row.
    ''' </summary>
    Public Class Criteria
    End Class
End Namespace
