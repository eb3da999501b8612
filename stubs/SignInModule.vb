' Stand-in for the hospital system's sign-in: it puts the signed-in user's UserName, CounterName
' and HoCode into the session from web.config's appSettings.
Public Class SignInModule
    Implements IHttpModule

    Public Sub Init(ByVal application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.PostAcquireRequestState,
            Sub(sender, e)
                Dim session As SessionState.HttpSessionState = HttpContext.Current.Session
                If session IsNot Nothing Then
                    For Each key As String In {"UserName", "CounterName", "HoCode"}
                        session(key) = ConfigurationManager.AppSettings(key)
                    Next
                End If
            End Sub
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
