''' <summary>
''' A database of the tests' own, made from the site's schema in a new folder.
''' </summary>
Public Module TestData
    Public ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "printadvance-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Runs the SQL with the sqlite3 command on the database file.</summary>
    Public Sub RunSql(ByVal database As String, ByVal sql As String)
        Dim info As New ProcessStartInfo("sqlite3", """" & database & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using sqlite As Process = Process.Start(info)
            sqlite.StandardInput.Write(sql)
            sqlite.StandardInput.Close()
            sqlite.WaitForExit()
            Assert.Equal(0, sqlite.ExitCode)
        End Using
    End Sub

    Public Sub CreateDatabase(ByVal database As String)
        RunSql(database, File.ReadAllText(Path.Combine(Repo, "src", "App_Data", "schema.sql")) &
            "INSERT INTO currency VALUES ('Rupees', 'Paise');")
    End Sub
End Module
