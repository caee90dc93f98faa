''' <summary>
''' Fetches the rendered provisioning page and checks its HTML. With a known profile, the page lists
''' the parameters, fills in the form, leaves btn_do enabled and embeds the handler URL with the
''' same query string. With a missing or unknown profile, it shows only error rows, disables the
''' button and leaves out the form values and the send script.
''' </summary>
<Collection("site")>
Public Class PageTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' Returns the first input tag whose attributes include id="btn_do", or an empty string when
    ''' there is none.
    ''' </summary>
    Private Shared Function ButtonTag(html As String) As String
        Return Text.RegularExpressions.Regex.Match(html, "<input[^>]*id=""btn_do""[^>]*>").Value
    End Function

    <Fact>
    Public Sub GoodQueryStringListsParamsPreloadsFormAndRegistersScript()
        Dim html As String = Site.GetText("partner_welbevio_provioning.aspx?profile=1")

        Assert.Contains("<div>Profile desc</div><div>Welbevio sandbox, SIP over UDP</div>", html)
        Assert.Contains("<div>Profile</div><div>1</div>", html)
        Assert.Contains("<div>incoming query string params</div>", html)
        Assert.Contains("value=""sampleprovider_001""", html)
        Assert.Contains("value=""BASE64[AES_ENCODED_VALUE]""", html)
        Assert.DoesNotContain("disabled", ButtonTag(html))
        Assert.Contains("url: 'handler_welbevio_autoprov.ashx?profile=1'", html)
        For Each script As String In {"jquery/jquery.js", "jquery/qwebchannel.js"}
            ' Script paths must be rendered from the site root, and each file must be served with
            ' some content.
            Assert.Contains(String.Format("src=""/{0}""", script), html)
            Assert.NotEmpty(Site.GetText(script))
        Next
    End Sub

    <Fact>
    Public Sub BadQueryStringListsErrorsOnly()
        For Each bad As String() In {
                New String() {"", "<div>Error [1]</div><div>(ProfileMissing)</div>"},
                New String() {"?profile=9", "<div>Error [2]</div><div>(ProfileUnknown)</div><div>Unknown profile &#39;9&#39;.</div>"}}
            ' The expected message uses &#39; because the apostrophes around the profile are
            ' HTML-encoded when written to the page.
            Dim html As String = Site.GetText("partner_welbevio_provioning.aspx" & bad(0))

            Assert.Contains(bad(1), html)
            Assert.Contains("disabled", ButtonTag(html))
            Assert.DoesNotContain("sampleprovider_001", html)
            Assert.DoesNotContain("sendAutoprovData", html)
        Next
    End Sub
End Class
