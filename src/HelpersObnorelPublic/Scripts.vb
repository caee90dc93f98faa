Namespace HelpersObnorelPublic
    Public Class Scripts
        ''' <summary>
        ''' Adds a script file to the page header. "~/" paths are resolved against the application
        ''' root; Defer adds the defer attribute.
        ''' </summary>
        Public Shared Sub RegisterFileHeader(Page As System.Web.UI.Page, Url As String, Defer As Boolean)
            Dim script As New System.Web.UI.HtmlControls.HtmlGenericControl("script")
            script.Attributes("type") = "text/javascript"
            script.Attributes("src") = Page.ResolveUrl(Url)
            If Defer Then script.Attributes("defer") = "defer"
            Page.Header.Controls.Add(script)
        End Sub
        ''' <summary>
        ''' Registers Script, wrapped in script tags, under Key on the page being served. It is a
        ''' start-up script, so it runs after the page's elements exist.
        ''' </summary>
        Public Shared Sub RegisterClientScriptBlock(Script As String, Key As String)
            Dim Page As System.Web.UI.Page = CType(System.Web.HttpContext.Current.Handler, System.Web.UI.Page)
            Page.ClientScript.RegisterStartupScript(Page.GetType, Key, Script, True)
        End Sub
    End Class
End Namespace
