Namespace ASP

    ' The site's application class, under the name that ASP.NET gives the class it builds from a Global.asax.
    Public Class global_asax
        Inherits HttpApplication
    End Class

End Namespace
