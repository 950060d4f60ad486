' Stand-in for the product's sign-in, which is not rebuilt here. It signs each new session in as
' the user that the SignInUser setting of Web.config names, so that Session("UserCode") is set as
' the real sign-in leaves it. It makes no other decision. Registered in Web.config (httpModules).
Public Class SignInStub
    Implements IHttpModule

    Public Sub Init(ByVal context As HttpApplication) Implements IHttpModule.Init
        AddHandler context.PostAcquireRequestState, AddressOf SignIn
    End Sub

    Private Sub SignIn(ByVal sender As Object, ByVal e As EventArgs)
        Dim session As SessionState.HttpSessionState = CType(sender, HttpApplication).Context.Session
        If session IsNot Nothing AndAlso session.IsNewSession Then
            session("UserCode") = ConfigurationManager.AppSettings("SignInUser")
        End If
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
