Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' The layout of one item table of a print template, read by GenFunction.GetPrintTable.
    ''' </summary>
    Public Class PrintTable
        Public Property Name As String
        Public Property TableStyle As String
        Public Property HeaderRowStyle As String
        Public Property HeaderDefaultCellStyle As String
        Public Property ItemRowStyle As String
        Public Property ItemDefaultCellStyle As String
        Public Property Fields As New List(Of PrintField)
    End Class

    Public Class PrintField
        Public Property Id As String
        Public Property Title As String
        Public Property Visible As Boolean
        Public Property HeaderStyle As String
        Public Property ItemStyle As String
    End Class

    Public Class PrintTableList
        Inherits List(Of PrintTable)

        ''' <summary>
        ''' The table laid out for the placeholder name, such as "[item List]".
        ''' </summary>
        Public Function GetPrintTable(ByVal name As String) As PrintTable
            Return Find(Function(table) table.Name = name)
        End Function
    End Class
End Namespace
