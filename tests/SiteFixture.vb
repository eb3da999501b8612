''' <summary>
''' A copy of the built site with its own database, served by start.sh on a free port of its own.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets a fresh temp folder, and Database points at the copied site's App_Data
    ''' file.
    ''' </summary>
    Public ReadOnly Site As String = NewFolder()
    Public ReadOnly Database As String = Path.Combine(Site, "App_Data", "CAS.db")
    Private ReadOnly Port As Integer
    Private ReadOnly Server As Process

    Public Sub New()
        Me.New("")
    End Sub

    ''' <summary>A site whose web.config leaves out the named appSettings key, so the session lacks it.</summary>
    Protected Sub New(ByVal leftOutSetting As String)
        ' Copies the contents of src, hidden files included, and waits so the edits below see the
        ' whole copy.
        Process.Start("cp", "-r """ & Path.Combine(Repo, "src") & "/."" """ & Site & """").WaitForExit()
        Dim config As String = Path.Combine(Site, "web.config")
        ' Removes the appSettings entry with the given key; the parameterless constructor passes
        ' "", which matches only an entry whose key is empty.
        File.WriteAllText(config, Text.RegularExpressions.Regex.Replace(File.ReadAllText(config), "<add key=""" & leftOutSetting & """[^>]*>", ""))
        ' Drops any database and logs copied from src, so each site starts empty and ErrorLog
        ' reads only this run.
        If File.Exists(Database) Then File.Delete(Database)
        If Directory.Exists(Path.Combine(Site, "Errorlog")) Then Directory.Delete(Path.Combine(Site, "Errorlog"), True)
        CreateDatabase(Database)
        RunSql(Database, "INSERT INTO hospital VALUES ('City Hospital', '12 Main Road', '', 'Kochi', 'Kerala', 3);" &
            "INSERT INTO outlet VALUES ('OU1', 'IP Billing Counter', 'HO1');")
        ' Port 0 lets the system pick a free port, which is released for the server to bind.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim info As New ProcessStartInfo("sh", """" & Path.Combine(Repo, "start.sh") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("SITE") = Site
        info.EnvironmentVariables("PORT") = Port.ToString()
        Server = Process.Start(info)
        ' Polls up to 120 times, half a second apart; the filter lets the last WebException
        ' escape, so a site that never answers fails the fixture.
        For attempt As Integer = 1 To 120
            Try
                GetPage("")
                Exit For
            Catch ex As WebException When attempt < 120
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    ''' <summary>The page's HTML for the query; an error status throws a WebException.</summary>
    Public Function GetPage(ByVal query As String) As String
        Using client As New WebClient()
            Return client.DownloadString("http://127.0.0.1:" & Port & "/IP/PrintAdvance.aspx" & query)
        End Using
    End Function

    Public Function GetStatus(ByVal path As String) As HttpStatusCode
        Try
            Using client As New WebClient()
                client.DownloadString("http://127.0.0.1:" & Port & path)
            End Using
            Return HttpStatusCode.OK
        Catch ex As WebException When ex.Response IsNot Nothing
            Return CType(ex.Response, HttpWebResponse).StatusCode
        End Try
    End Function

    ''' <summary>The page's HTML from the start of what the page put in PrintAreaDiv.</summary>
    Public Function PrintArea(ByVal query As String) As String
        Const marker As String = "<div id=""PrintAreaDiv"" style=""display:block"">"
        Dim html As String = GetPage(query)
        Assert.Contains(marker, html)
        ' Returns the rest of the page after the marker, so an empty print area starts with its
        ' closing div.
        Return html.Substring(html.IndexOf(marker) + marker.Length)
    End Function

    Public Function ErrorLog() As String
        Dim folder As String = Path.Combine(Site, "Errorlog")
        Return If(Directory.Exists(folder), String.Join("", Directory.GetFiles(folder).Select(Function(file) IO.File.ReadAllText(file))), "")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends the default kill signal to the sh process and waits up to ten seconds for it to
        ' end.
        Process.Start("kill", Server.Id.ToString()).WaitForExit()
        Server.WaitForExit(10000)
    End Sub
End Class
