''' <summary>
''' Runs a headless Chromium through the provisioning page end to end. One test puts a transport
''' stub in place before any page script runs, fills two fields and clicks send. It then reads the
''' calls the stub recorded in qtHostCalls to check that the fetched XML reached the host unchanged,
''' was stored escaped in hid_xml and was logged by length. The other test loads the page without
''' the stub and checks the log.
''' </summary>
<Collection("site")>
Public Class BrowserTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(Site As SiteFixture)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' Uses a Chromium and chromedriver at fixed /usr/bin paths; the flags keep the browser
    ''' headless and quiet.
    ''' </summary>
    Private Shared Function NewDriver() As ChromeDriver
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--no-first-run")
        Return New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
    End Function

    ''' <summary>
    ''' Polls Condition every 200 ms for about 30 seconds and returns False on timeout, so the
    ''' Assert.True around it fails.
    ''' </summary>
    Private Shared Function Eventually(Condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until Condition()
            If Now > deadline Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function

    Private Shared Function LogText(driver As ChromeDriver) As String
        Return driver.FindElement(By.Id("div_logs")).Text
    End Function

    <Fact>
    Public Sub ClickHandsFetchedXmlToTheSdkHost()
        Using driver As ChromeDriver = NewDriver()
            Dim stub As String = IO.File.ReadAllText(IO.Path.Combine(Site.Root, "stubs", "qt-webchannel-transport.js"))
            ' Registered through CDP so the stub exists before the page's own scripts run in each
            ' new document.
            driver.ExecuteCdpCommand("Page.addScriptToEvaluateOnNewDocument", New Dictionary(Of String, Object) From {{"source", stub}})
            driver.Navigate.GoToUrl(Site.BaseUrl & "partner_welbevio_provioning.aspx?profile=1")

            ' The page must ask for exactly one fixed size, 0 by 800, once the stubbed channel is
            ' ready.
            Assert.True(Eventually(Function() "[[0,800]]".Equals(driver.ExecuteScript(
                "return JSON.stringify(qtHostCalls.filter(c => c.method == 'jsSetFixedSize').map(c => c.args))"))))
            For Each field As String() In {New String() {"tbox_UniqueIDOfAccount", "partner_042"}, New String() {"tbox_SIPPort", "5080"}}
                driver.FindElement(By.Id(field(0))).Clear()
                driver.FindElement(By.Id(field(0))).SendKeys(field(1))
            Next
            driver.FindElement(By.Id("btn_do")).Click()

            Dim imported As String = Nothing
            ' The lambda saves the first imported argument in the captured variable so that the
            ' asserts below can read it.
            Assert.True(Eventually(Function()
                                       imported = CStr(driver.ExecuteScript(
                                           "return qtHostCalls.filter(c => c.method == 'jsProvisioningDataImport').map(c => c.args[0])[0]"))
                                       Return imported IsNot Nothing
                                   End Function))
            Assert.Contains("<UniqueIDOfAccount>partner_042</UniqueIDOfAccount>", imported)
            Assert.Contains("<SIPPort>5080</SIPPort>", imported)
            Dim hidXml As String = driver.FindElement(By.Id("hid_xml")).GetAttribute("value")
            Assert.StartsWith("%3Cprovisioning", hidXml)
            ' hid_xml holds the same XML percent-escaped, so unescaping it must give back exactly
            ' what the host received.
            Assert.Equal(imported, CStr(driver.ExecuteScript("return unescape(arguments[0])", hidXml)))
            Assert.Contains("Receiving data, length: " & imported.Length, LogText(driver))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutQtThePageLogsThatItCannotSend()
        Using driver As ChromeDriver = NewDriver()
            driver.Navigate.GoToUrl(Site.BaseUrl & "partner_welbevio_provioning.aspx?profile=1")
            ' Checked right after navigation with no wait, so the page must log this while it
            ' loads.
            Assert.Contains("This version needs QT.WebChannelTransport", LogText(driver))

            driver.FindElement(By.Id("btn_do")).Click()
            Assert.True(Eventually(Function() LogText(driver).Contains("Cannot send data to SDK")))
        End Using
    End Sub
End Class
