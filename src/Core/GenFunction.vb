Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction

        ''' <summary>
        ''' Fills the hospital header placeholders [Hospital Name] and [HospitalAddress].
        ''' </summary>
        Public Sub HospitalInformation(ByRef html As String)
            ' Retrieve returns every hospital row and only the first is used; an empty hospital
            ' table makes the (0) index throw.
            Dim hospital As Domain.HospitalDto = New Domain.HospitalBLL().Retrieve(New Criteria())(0)
            Dim parts() As String = {hospital.HospitalAddress1, hospital.HospitalAddress2, hospital.HospitalAddress3, hospital.HospitalAddress4}
            html = html.Replace("[Hospital Name]", hospital.HospitalName)
            ' Blank address lines drop out before the join, so the fixture's '12 Main Road', '',
            ' 'Kochi', 'Kerala' prints as 12 Main Road, Kochi, Kerala.
            html = html.Replace("[HospitalAddress]", String.Join(", ", parts.Where(Function(part) part <> "")))
        End Sub

        ''' <summary>
        ''' Reads the table configurations a template holds, each an XML PrintTable element inside
        ''' an HTML comment, and takes them out of the template.
        ''' </summary>
        Public Function GetPrintTable(ByRef html As String) As PrintTableList
            Dim tables As New PrintTableList
            ' Singleline lets the lazy .*? cross line breaks and stop at the first closing tag, so
            ' each comment yields one table; the matches are taken from the string as passed in,
            ' so reassigning html below leaves them intact.
            For Each block As Match In Regex.Matches(html, "<!--\s*(<PrintTable\b.*?</PrintTable>)\s*-->", RegexOptions.Singleline)
                Dim element As XElement = XElement.Parse(block.Groups(1).Value)
                Dim table As New PrintTable With {.Name = element.@Name, .TableStyle = element.@TableStyle,
                    .HeaderRowStyle = element.@HeaderRowStyle, .HeaderDefaultCellStyle = element.@HeaderDefaultCellStyle,
                    .ItemRowStyle = element.@ItemRowStyle, .ItemDefaultCellStyle = element.@ItemDefaultCellStyle}
                For Each field As XElement In element.Elements("PrintField")
                    ' Visible goes through CBool, so the attribute must read as a Boolean such as
                    ' True or False.
                    table.Fields.Add(New PrintField With {.Id = field.@Id, .Title = field.@Title, .Visible = CBool(field.@Visible),
                        .HeaderStyle = field.@HeaderStyle, .ItemStyle = field.@ItemStyle})
                Next
                tables.Add(table)
                ' Removing the whole comment keeps the config text out of the printed page.
                html = html.Replace(block.Value, "")
            Next
            Return tables
        End Function

        Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
            ' In the format, / stands for the current culture's date separator, so dd/MM/yyyy
            ' gives 02/12/2026 only where that separator is a slash.
            Return Convert.ToDateTime(value).ToString(format)
        End Function

        ''' <summary>
        ''' Appends the message and the exception to the day's log file under ~/Errorlog/.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
            ' MapPath needs a current request; the folder is made when absent, and each day gets
            ' its own file.
            Dim folder As String = HttpContext.Current.Server.MapPath("~/Errorlog/")
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "ErrorLog_" & DateTime.Today.ToString("yyyy-MM-dd") & ".txt"),
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
