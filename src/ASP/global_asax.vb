Namespace ASP

    ''' <summary>
    ''' The application class, run by the host through Global.asax.
    ''' </summary>
    ''' <remarks>
    ''' Stand-in for the larger program's sign-in, which is not rebuilt here: Session_Start fills
    ''' the session values that a sign-in gives, from the "SignIn." settings in web.config.
    ''' </remarks>
    Public Class global_asax
        Inherits HttpApplication

        Protected Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
            Session("UserName") = ConfigurationManager.AppSettings("SignIn.UserName")
            Session("CultureInfo") = ConfigurationManager.AppSettings("SignIn.CultureInfo")
            Session("UserCultureInfo") = ConfigurationManager.AppSettings("SignIn.UserCultureInfo")
            Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("SignIn.PassiveNode"))
        End Sub

    End Class

End Namespace
