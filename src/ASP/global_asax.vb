Namespace ASP
    ''' <summary>
    ''' The site's application class, the precompiled form of its Global.asax, which handles no
    ''' application events. bin/App_global.asax.compiled registers it with the host.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
