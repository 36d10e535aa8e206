' Stand-in for the hospital's sign-in, which this project doesn't hold: gives each new session the
' hospital code and the user code of the settings HoCode and UserCode in web.config.
Public Class SignIn
    Implements IHttpModule

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.PostAcquireRequestState, AddressOf SignInNewSession
    End Sub

    Private Sub SignInNewSession(ByVal sender As Object, ByVal e As EventArgs)
        Dim session = HttpContext.Current.Session
        If session IsNot Nothing AndAlso session.IsNewSession Then
            session("HoCode") = ConfigurationManager.AppSettings("HoCode")
            session("UserCode") = ConfigurationManager.AppSettings("UserCode")
        End If
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

End Class
