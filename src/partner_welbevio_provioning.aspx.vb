' Builds a test page that gathers SIP account settings in text boxes, posts them as JSON to an
' autoprovisioning handler, and passes the XML reply to a Qt host through QWebChannel. Page_Init
' parses the query string first; if it has errors, they are shown, the button stays disabled and
' no script is registered. Otherwise the page registers the client script, logs the incoming
' parameters and fills default values. In the browser, a button click runs sendAutoprovData, whose
' success handler stores the XML in hid_xml and calls sendToSDK. sendToSDK reads hid_xml back and
' hands it to the window.qtChannel object that the QWebChannel callback set up.
Imports HelpersObnorelPublic
Imports AutoprovLibs.Sandbox.WelbevioProvisioing

Partial Class sandbox_tests_partner_welbevio_provioning
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' This path is relative and lacks "~/", so jQueryAjax leaves it unchanged and the browser
    ''' resolves it against the page's own folder.
    ''' </summary>
    Private pHandlerWelbevioAutoprovURL As String = "handler_welbevio_autoprov.ashx"
    ''' <summary>
    ''' Assigned once per request in Page_Init, and read by ShowException and ShowQS, so those must
    ''' run only after it is set.
    ''' </summary>
    Private pQS As QueryString

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Scripts.RegisterFileHeader(Me.Page, "~/jquery/jquery.js", False)
        Scripts.RegisterFileHeader(Me.Page, "~/jquery/qwebchannel.js", False)
        ' Disabling before the parse means the error path below leaves the button disabled without
        ' further code.
        btn_do.Enabled = False

        pQS = New QueryString
        If pQS.Exceptions.Count > 0 Then
            ' Exiting here skips JS, ShowQS and PreloadValues, so the error page gets no client
            ' script and no default values.
            ShowException()
            Exit Sub
        Else
            btn_do.Enabled = True
        End If

        JS()
        ShowQS()
        PreloadValues()
    End Sub
    ''' <summary>
    ''' Adds one row to div_exception for each parse error, nested in a content div; the first div
    ''' added stays empty.
    ''' </summary>
    Private Sub ShowException()
        Dim div_ex As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        div_exception.Controls.Add(div_ex)
        Dim div_content As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        div_exception.Controls.Add(div_content)
        pQS.Exceptions.ForEach(
                Sub(ex As QueryString.qsException)
                    Dim div_row As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
                    div_content.Controls.Add(div_row)

                    Dim s As New System.Text.StringBuilder("")
                    s.AppendFormat("<div>Error [{0}]</div>", ex.exCode)
                    ' GetName returns Nothing for a code not defined in the enum, which formats as
                    ' an empty div.
                    s.AppendFormat("<div>({0})</div>", System.Enum.GetName(GetType(QueryString.ExceptionCode), ex.exCode))
                    s.AppendFormat("<div>{0}</div>", System.Web.HttpUtility.HtmlEncode(ex.exMessage))

                    div_row.InnerHtml = s.ToString
                End Sub
        )
    End Sub
    ''' <summary>
    ''' Every row goes in at index 0, so the last row added ends up on top. The profile row shows
    ''' first, then the properties in reverse reflection order, then the header row.
    ''' </summary>
    Private Sub ShowQS()
        'add log 
        Using div_row As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_row.InnerHtml = String.Format("<div>{0}</div><div>incoming query string params</div>", Format(Now, "HH:mm:ss"))
            div_logs.Controls.AddAt(0, div_row)
        End Using

        'QueryString.qsParams
        For Each p As System.Reflection.PropertyInfo In GetType(QueryString.qsParams).GetProperties
            Using div_row As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
                ' Reads every public property of qsParams by reflection, so new properties appear
                ' without changes here; Convert.ToString turns Nothing into an empty string.
                div_row.InnerHtml = String.Format("<div>{0}</div><div>{1}</div>", p.Name, System.Web.HttpUtility.HtmlEncode(Convert.ToString(p.GetValue(pQS.Params))))
                div_logs.Controls.AddAt(0, div_row)
            End Using
        Next
        'profile name
        Using div_row As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_row.InnerHtml = String.Format("<div>{0}</div><div>{1}</div>", "Profile desc", System.Web.HttpUtility.HtmlEncode(pQS.ProfileName))
            div_logs.Controls.AddAt(0, div_row)
        End Using
    End Sub
    ''' <summary>
    ''' Runs during Init, before posted form data is applied, so on a postback the user's typed
    ''' values replace these defaults. dataset() also reads the boxes at click time, not these
    ''' constants.
    ''' </summary>
    Private Sub PreloadValues()
        tbox_UniqueIDOfAccount.Text = "sampleprovider_001"
        tbox_Registrar.Text = "sip.provider.example"
        tbox_Realm.Text = "sip.provider.example"
        tbox_UserName.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_Password.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_AuthUSer.Text = ""
        tbox_INTEGERUsername.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_INTEGERPassword.Text = "BASE64[AES_ENCODED_VALUE]"
        tbox_INTEGERArchiveURL.Text = "https://archive.example"
        tbox_DisableVideo.Text = "0"
        tbox_SocketType.Text = "UDP"
        tbox_SIPPort.Text = "5060"
        tbox_RegisterExpires.Text = "300"
        tbox_DNSServer.Text = "0"
        tbox_Anonymous.Text = "0"
        tbox_DTMFInbandOutband.Text = "1"
        tbox_UseExternalIP.Text = "1"
    End Sub
    ''' <summary>
    ''' Emits a single client script block whose functions depend on each other: the click handler,
    ''' sendAutoprovData, sendToSDK, addLog and dataset.
    ''' </summary>
    Private Sub JS()
        Dim sb_js As New System.Text.StringBuilder
        Dim jsEOL As String = System.Environment.NewLine

        sb_js.AppendLine("if (typeof qt == 'undefined') {")
        sb_js.AppendLine("   addLog('This version needs QT.WebChannelTransport');")
        sb_js.AppendLine("} else {")
        sb_js.AppendLine("   if (typeof qt.webChannelTransport == 'undefined') {")
        sb_js.AppendLine("       addLog('qt.webChannelTransport is not defined');")
        sb_js.AppendLine("   } else {")
        ' The callback runs asynchronously, so window.qtChannel exists only after the channel
        ' connects; sendToSDK later uses this global.
        sb_js.AppendLine("       new QWebChannel(qt.webChannelTransport, function(channel){")
        sb_js.AppendLine("           var webobj = channel.objects.webobj;")
        sb_js.AppendLine("           window.qtChannel = webobj;")
        sb_js.AppendLine("           qtChannel.jsSetFixedSize(0, 800);")
        sb_js.AppendLine("       });")
        sb_js.AppendLine("   }")
        sb_js.AppendLine("}")


        ' Each key takes the live value of a text box, found by its server-generated ClientID. The
        ' trailing 'dummy': 0 lets every field line end in a comma.
        sb_js.Append(jsEOL & "function dataset() {")
        sb_js.Append(jsEOL & "        return {")
        sb_js.Append(jsEOL & "            sipAccount : {")


        sb_js.AppendFormat(jsEOL & "          'UniqueIDOfAccount': $('#{0}').val(),", tbox_UniqueIDOfAccount.ClientID)
        sb_js.AppendFormat(jsEOL & "          'Anonymous': $('#{0}').val(),", tbox_Anonymous.ClientID)
        sb_js.AppendFormat(jsEOL & "          'AuthUSer': $('#{0}').val(),", tbox_AuthUSer.ClientID)

        sb_js.AppendFormat(jsEOL & "          'DisableVideo': $('#{0}').val(),", tbox_DisableVideo.ClientID)
        sb_js.AppendFormat(jsEOL & "          'DNSServer': $('#{0}').val(),", tbox_DNSServer.ClientID)
        sb_js.AppendFormat(jsEOL & "          'DTMFInbandOutband': $('#{0}').val(),", tbox_DTMFInbandOutband.ClientID)

        sb_js.AppendFormat(jsEOL & "          'INTEGERUsername': $('#{0}').val(),", tbox_INTEGERUsername.ClientID)
        sb_js.AppendFormat(jsEOL & "          'INTEGERPassword': $('#{0}').val(),", tbox_INTEGERPassword.ClientID)
        sb_js.AppendFormat(jsEOL & "          'INTEGERArchiveURL': $('#{0}').val(),", tbox_INTEGERArchiveURL.ClientID)

        sb_js.AppendFormat(jsEOL & "          'Password': $('#{0}').val(),", tbox_Password.ClientID)
        sb_js.AppendFormat(jsEOL & "          'Realm': $('#{0}').val(),", tbox_Realm.ClientID)

        sb_js.AppendFormat(jsEOL & "          'RegisterExpires': $('#{0}').val(),", tbox_RegisterExpires.ClientID)
        sb_js.AppendFormat(jsEOL & "          'Registrar': $('#{0}').val(),", tbox_Registrar.ClientID)
        sb_js.AppendFormat(jsEOL & "          'SIPPort': $('#{0}').val(),", tbox_SIPPort.ClientID)
        sb_js.AppendFormat(jsEOL & "          'SocketType': $('#{0}').val(),", tbox_SocketType.ClientID)
        sb_js.AppendFormat(jsEOL & "          'UseExternalIP': $('#{0}').val(),", tbox_UseExternalIP.ClientID)


        sb_js.AppendFormat(jsEOL & "          'UserName': $('#{0}').val(),", tbox_UserName.ClientID)

        sb_js.Append(jsEOL & "                'dummy':        0")
        sb_js.Append(jsEOL & "            }")
        sb_js.Append(jsEOL & "        };")
        sb_js.Append(jsEOL & "}")

        ' Request.Url.Query is empty or starts with "?", so "?a=1" gives
        ' "handler_welbevio_autoprov.ashx?a=1" and the handler sees the same parameters as the
        ' page.
        Dim RequestURL As String = pHandlerWelbevioAutoprovURL & Request.Url.Query
        ' Passed as a raw JavaScript expression, not a string literal, so the browser evaluates
        ' dataset() each time the request is sent.
        Dim RequestDataToSend As String = "JSON.stringify(dataset())"

        Dim _OnSuccess As New Text.StringBuilder
        _OnSuccess.Append(jsEOL & "         var xmlString = new XMLSerializer().serializeToString(data);")
        ' escape() stores the serialized XML in the hidden field as escaped text, and sendToSDK
        ' reverses it with unescape() before the import call.
        _OnSuccess.AppendFormat(jsEOL & "   $('#{0}').val(escape(xmlString));", Me.hid_xml.ClientID)
        _OnSuccess.Append(jsEOL & "         console.log(xmlString);")
        _OnSuccess.Append(jsEOL & "         addLog('Receiving data, length: ' + xmlString.length);")
        ' sendToSDK is reached only from this success handler, so the SDK import happens only
        ' after a successful response.
        _OnSuccess.Append(jsEOL & "         sendToSDK();")

        Dim _OnError As New Text.StringBuilder
        _OnError.Append("console.info('xhr', xhr);")

        sb_js.Append(jsEOL & "function sendAutoprovData() {")
        sb_js.Append(jQueryAjax(RequestURL, 30, RequestDataToSend, _OnSuccess.ToString, _OnError.ToString, ""))
        sb_js.Append(jsEOL & "}")


        sb_js.Append(jsEOL & "$(function(){")
        ' The doubled braces are AppendFormat escapes that produce single braces in the emitted
        ' JavaScript.
        sb_js.AppendFormat("   $('#{0}').click(function(e){{", Me.btn_do.ClientID)
        sb_js.Append(jsEOL & "        e.preventDefault();")
        sb_js.Append(jsEOL & "        addLog('<hr>', false);")
        sb_js.Append(jsEOL & "        addLog('Fetching sdk data from service...');")
        sb_js.Append(jsEOL & "        sendAutoprovData();")
        sb_js.Append(jsEOL & "    });")
        sb_js.Append(jsEOL & "});")

        sb_js.Append(jsEOL & "function sendToSDK() {")
        ' This checks only that qt exists, not that qtChannel has been set by the channel
        ' callback.
        sb_js.Append(jsEOL & "    if (typeof qt != 'undefined') {")
        sb_js.Append(jsEOL & "        addLog('Sending data to SDK thru \""jsProvisioningDataImport()\""...');")
        sb_js.AppendFormat(jsEOL & "  qtChannel.jsProvisioningDataImport( unescape($('#{0}').val()) )", Me.hid_xml.ClientID)
        sb_js.Append(jsEOL & "    } else {")
        sb_js.Append(jsEOL & "        addLog('Cannot send data to SDK thru \""jsProvisioningDataImport()\""... \""qtChannel\"" is not defined ');")
        sb_js.Append(jsEOL & "    }")
        sb_js.Append(jsEOL & "}")

        sb_js.Append(jsEOL & "function addLog(text, addTimeStamp) {")
        ' Only an explicit false suppresses the timestamp; when the argument is omitted, it shows
        ' the time as HH:MM:SS.
        sb_js.Append(jsEOL & "    let timestamp = (addTimeStamp != 'undefined' && addTimeStamp === false) ? '' : (new Date()).toTimeString().split(' ')[0];")
        sb_js.Append(jsEOL & "    let divTimestamp = $('<div>').html(timestamp);")
        sb_js.Append(jsEOL & "    let divText = $('<div>').html(text);")
        sb_js.Append(jsEOL & "    let logDiv = $('<div>');")
        sb_js.Append(jsEOL & "    logDiv.append(divTimestamp);")
        sb_js.Append(jsEOL & "    logDiv.append(divText);")
        ' Prepending puts the newest entry first, matching the order of the server-side rows from
        ' ShowQS.
        sb_js.AppendFormat(jsEOL & "  $('#{0}').prepend(logDiv);", Me.div_logs.ClientID)
        sb_js.Append(jsEOL & "}")

        Scripts.RegisterClientScriptBlock(sb_js.ToString, "js__dev_welbevioAutoprov")
    End Sub
    ''' <summary>
    ''' Returns the JavaScript text of one $.ajax call, not a function. Timeout is in seconds and is
    ''' multiplied in the emitted code, for example 30 gives "timeout: 30*1000". Zero or less falls
    ''' back to 10. dataType 'xml' makes jQuery parse the reply as an XML document, which is why the
    ''' success code serializes it.
    ''' </summary>
    Shared Function jQueryAjax(RequestURL As String, Timeout As Integer, DataToSend As String, OnSuccess As String, OnError As String, OnComplete As String) As System.Text.StringBuilder
        Dim s As New System.Text.StringBuilder
        If RequestURL = "" Then
            ' With an empty URL, the caller's function only logs to the console and sends nothing.
            s.Append("console.log('Public Shared Function jQueryAjax() > empty request uri!');")
        Else
            ' App-relative paths are turned into absolute virtual paths; other URLs are left as
            ' given.
            If RequestURL.StartsWith("~/") Then RequestURL = System.Web.VirtualPathUtility.ToAbsolute(RequestURL)

            s.AppendLine("")
            s.AppendLine("$.ajax({")

            s.AppendLine(" cache: false,")
            s.AppendLine(" type: 'POST',")

            s.AppendLine(" dataType: 'xml',")
            s.AppendLine(" contentType: 'application/json; charset=utf-8',")


            ' Inserted without quotes, so callers must pass valid JavaScript, such as the
            ' JSON.stringify expression above.
            s.AppendFormat(" data: {0},", DataToSend)
            s.AppendLine("")

            ' Encoded so the URL is safe inside the single-quoted JavaScript literal.
            s.AppendFormat(" url: '{0}',", System.Web.HttpUtility.JavaScriptStringEncode(RequestURL))
            s.AppendLine("")
            s.AppendFormat(" timeout: {0}*1000,", IIf(Timeout > 0, Timeout, 10))
            s.AppendLine("")
            s.AppendFormat(" success: function(data, status){{ {0} }},", OnSuccess)
            s.AppendLine("")
            s.AppendFormat(" error: function(xhr, status, e){{ {0} }},", OnError)
            s.AppendLine("")
            s.AppendFormat(" complete: function(status){{ {0} }}", OnComplete)
            s.AppendLine("")
            s.AppendLine("});")

        End If
        Return s
    End Function
End Class
