''' <summary>
''' The service the sandbox page fetches from. It takes the page's query string and its JSON body,
''' {"sipAccount": {...}}, and answers the provisioning XML: one element per posted member, in the
''' posted order. Values are passed on as they are.
''' </summary>
Public Class sandbox_tests_handler_welbevio_autoprov
    Implements System.Web.IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim pQS As New AutoprovLibs.Sandbox.WelbevioProvisioing.QueryString
        If pQS.Exceptions.Count > 0 Then
            Dim s As New System.Text.StringBuilder
            pQS.Exceptions.ForEach(
                Sub(ex) s.AppendFormat("Error [{0}] ({1}) {2}", ex.exCode, System.Enum.GetName(GetType(AutoprovLibs.Sandbox.WelbevioProvisioing.QueryString.ExceptionCode), ex.exCode), ex.exMessage).AppendLine())
            BadRequest(context, s.ToString)
            Exit Sub
        End If

        Dim sipAccount As Dictionary(Of String, Object) = Nothing
        Using reader As New System.IO.StreamReader(context.Request.InputStream, context.Request.ContentEncoding)
            Try
                Dim data = TryCast(New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(reader.ReadToEnd), Dictionary(Of String, Object))
                If data IsNot Nothing AndAlso data.ContainsKey("sipAccount") Then sipAccount = TryCast(data("sipAccount"), Dictionary(Of String, Object))
            Catch ex As ArgumentException
                ' Not JSON: answered below like a body without sipAccount.
            End Try
        End Using
        If sipAccount Is Nothing Then
            BadRequest(context, "The body holds no sipAccount object.")
            Exit Sub
        End If

        ' "dummy" is only there so that every field line of the page's script can end in a comma.
        Dim xSipAccount As New XElement("sipAccount")
        For Each member As KeyValuePair(Of String, Object) In sipAccount
            If member.Key <> "dummy" Then xSipAccount.Add(New XElement(member.Key, Convert.ToString(member.Value)))
        Next
        Dim xProvisioning As New XElement("provisioning", New XAttribute("profile", pQS.Params.Profile), New XAttribute("name", pQS.ProfileName), xSipAccount)

        context.Response.ContentType = "text/xml"
        context.Response.ContentEncoding = System.Text.Encoding.UTF8
        context.Response.Write(xProvisioning.ToString)
    End Sub
    Private Shared Sub BadRequest(context As System.Web.HttpContext, Message As String)
        context.Response.StatusCode = 400
        context.Response.ContentType = "text/plain"
        context.Response.Write(Message)
    End Sub
End Class
