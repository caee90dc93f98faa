''' <summary>
''' Posts JSON straight to the handler and checks both the XML it returns and its 400 refusals. The
''' success case sends a value with markup characters and a trailing dummy member. It expects the
''' values back unchanged and in order, with dummy left out.
''' </summary>
<Collection("site")>
Public Class HandlerTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' Blocks on .Result. Query is appended as given, so it must begin with "?" or be empty.
    ''' </summary>
    Private Function Post(Query As String, Json As String) As HttpResponseMessage
        Dim content As New StringContent(Json, Text.Encoding.UTF8, "application/json")
        Return Site.Http.PostAsync(Site.BaseUrl & "handler_welbevio_autoprov.ashx" & Query, content).Result
    End Function

    <Fact>
    Public Sub PostedAccountComesBackAsProvisioningXml()
        Dim response As HttpResponseMessage = Post("?profile=1",
            "{""sipAccount"":{""UniqueIDOfAccount"":""a<b&c"",""SIPPort"":""5060"",""UserName"":""BASE64[AES_ENCODED_VALUE]"",""dummy"":0}}")

        Assert.Equal(Net.HttpStatusCode.OK, response.StatusCode)
        Assert.Equal("text/xml", response.Content.Headers.ContentType.MediaType)
        Dim xml As XElement = XElement.Parse(response.Content.ReadAsStringAsync.Result)
        Assert.Equal("1", xml.@profile)
        ' The running site's appSettings supply this description for profile 1.
        Assert.Equal("Welbevio sandbox, SIP over UDP", xml.@name)
        Assert.Equal({"UniqueIDOfAccount|a<b&c", "SIPPort|5060", "UserName|BASE64[AES_ENCODED_VALUE]"},
                     xml.<sipAccount>.Elements.Select(Function(e) e.Name.LocalName & "|" & e.Value))
    End Sub

    <Fact>
    Public Sub BadQueryStringOrBodyIsRefused()
        ' Profile 9 has no appSettings entry, so the request is refused before the body is read.
        Dim unknownProfile As HttpResponseMessage = Post("?profile=9", "{""sipAccount"":{}}")
        Assert.Equal(Net.HttpStatusCode.BadRequest, unknownProfile.StatusCode)
        Assert.Contains("Error [2] (ProfileUnknown)", unknownProfile.Content.ReadAsStringAsync.Result)

        ' A body without a sipAccount member is refused even when the profile is good.
        Assert.Equal(Net.HttpStatusCode.BadRequest, Post("?profile=1", "{""account"":{}}").StatusCode)
    End Sub
End Class
