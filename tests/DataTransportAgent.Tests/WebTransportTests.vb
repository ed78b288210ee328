Imports System.IO
Imports System.Net.Sockets
Imports Xunit
Imports WebSynchLibrary.DownloadHTTP
Imports WebSynchLibrary.RssFeed

''' <summary>
''' Part 002: "Download Web Page" and "RSS Feed", run as Main runs them (SynchronizeAndUpdate, then the result,
''' then CleanUp), against pages served by python3 -m http.server from a temp folder.
''' </summary>
Public Class WebTransportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own GUID-named folder and its own
    ''' server.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dta-web-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Site As String = Path.Combine(Root, "site")
    Private Server As Process
    Private Port As Integer

    Public Sub New()
        Directory.CreateDirectory(Site)
        ' Binding port 0 lets the system choose a free port. The port is read, then released so
        ' the Python server can bind it.
        Dim L As New TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Port = CType(L.LocalEndpoint, Net.IPEndPoint).Port
        L.Stop()
        Dim Info As New ProcessStartInfo("python3", "-m http.server --bind 127.0.0.1 " & Port & " --directory """ & Site & """")
        Info.UseShellExecute = False
        ' Both output streams are redirected and read asynchronously below, so the server is not
        ' blocked by a full pipe.
        Info.RedirectStandardError = True
        Info.RedirectStandardOutput = True
        Server = Process.Start(Info)
        Server.BeginErrorReadLine()
        Server.BeginOutputReadLine()
        ' Polls up to 100 times, 100 ms apart (about 10 s), until a TCP connect succeeds. If none
        ' does, the constructor still returns and the tests fail at their first request.
        For i As Integer = 1 To 100
            Try
                Using C As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waiting for exit after the kill lets the folder be deleted once the server no longer
        ' holds it.
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
        ' An IOException from the delete is ignored, so leftover files do not fail a test that has
        ' already passed.
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function Url(ByVal Name As String) As String
        Return "http://127.0.0.1:" & Port & "/" & Name
    End Function

    ''' <summary>A transport whose storage folder is Root\Synchs\id, as the program lays it out.</summary>
    Private Function Prepare(Of T As TorteTo.SynchronizeBase)(ByVal Synch As T) As T
        Synch.Name = "Web test"
        ' The storage folder is named by the transport's GUID under Root\Synchs.
        Synch.StorageFolderOnDiskOverride = Path.Combine(Root, "Synchs", Synch.GUID)
        Directory.CreateDirectory(Synch.StorageFolderOnDiskOverride)
        Return Synch
    End Function

    ''' <summary>Shows the transport's settings control on a form, lets Edit fill it in, and saves it.</summary>
    Private Sub EditSettings(ByVal Synch As TorteTo.SynchronizeBase, ByVal Edit As Action(Of Func(Of String, Control)))
        Using F As New Form
            Dim Ctl As TorteTo.SettingsControlBase = Synch.GetSettingsControl()
            F.Controls.Add(Ctl)
            F.Show()
            ' Edit receives a finder that maps a name to the first control of that name at any
            ' depth.
            Edit(Function(Name) Ctl.Controls.Find(Name, True)(0))
            Ctl.Save()
        End Using
    End Sub

    Private Function Run(ByVal Synch As TorteTo.SynchronizeBase) As Boolean
        Synch.SynchronizeAndUpdate()
        ' Significance must be read before CleanUp, following the order Main uses.
        Dim Significant As Boolean = Synch.ResultsAreSignificant()
        Synch.CleanUp()
        Return Significant
    End Function

    <Fact>
    Public Sub DownloadWebPage_KeepsRegexMatchesAndAnUnchangedPageIsNotSignificant()
        ' One tag is upper-case SPAN. Only an ignore-case match finds both prices, so "[10][20]"
        ' proves the option was saved.
        File.WriteAllText(Path.Combine(Site, "prices.htm"), "<html><body><SPAN class=""price"">10</SPAN> and <span class=""price"">20</span></body></html>")
        Dim Synch As DownloadHTTP = Prepare(New DownloadHTTP)
        EditSettings(Synch, Sub(Find)
                                Find("TxtSourceURL").Text = Url("prices.htm")
                                CType(Find("RadSendPartOfPage"), RadioButton).Checked = True
                                Find("TxtRegex").Text = "<span class=""price"">(\d+)</span>"
                                Find("TxtReplace").Text = "[$1]"
                                ' Only the box whose text is " Ignore Case" is checked and every
                                ' other option is cleared, so the stored flags equal IgnoreCase
                                ' alone.
                                For Each C As CheckBox In Find("PHRegexOptions").Controls
                                    C.Checked = (C.Text = " Ignore Case")
                                Next
                            End Sub)
        Assert.Equal(CInt(Text.RegularExpressions.RegexOptions.IgnoreCase), Synch.RegexOptions)

        Assert.True(Run(Synch))
        Assert.Equal("[10][20]", Synch.GetHtmlForPopup())
        ' A second run over the same page is not significant.
        Assert.False(Run(Synch))
        File.Delete(Path.Combine(Site, "prices.htm"))
        ' With the page gone the request fails: not significant, and the popup is empty.
        Assert.False(Run(Synch))
        Assert.Equal("", Synch.GetHtmlForPopup())
        ' The failed run leaves the last result in place, so the page back as it was is no change.
        File.WriteAllText(Path.Combine(Site, "prices.htm"), "<span class=""price"">10</span><span class=""price"">20</span>")
        ' The new page differs in markup but yields the same "[10][20]", so change is judged on
        ' the formatted result rather than the raw page.
        Assert.False(Run(Synch))
    End Sub
    <Fact>
    Public Sub RssFeed_ShowsTheHeaderAndOnlyTheFirstItems()
        File.WriteAllText(Path.Combine(Site, "feed.xml"), "<rss><channel><title>News</title><description>All the news</description>" &
            "<item><title>One</title><link>http://a/1</link><description>d1</description></item>" &
            "<item><title>Two</title><link>http://a/2</link><description>d2</description></item>" &
            "<item><title>Three</title><link>http://a/3</link><description>d3</description></item></channel></rss>")
        Dim Synch As RssFeedBase = Prepare(New RssFeedBase)
        EditSettings(Synch, Sub(Find)
                                Find("TxtSourceURL").Text = Url("feed.xml")
                                CType(Find("RadSendPartOfPage"), RadioButton).Checked = True
                                ' Shows the top 2 of 3 items with the header on and descriptions
                                ' off. The expected popup has the title and channel description,
                                ' then two links, with no "Three" and no d1/d2.
                                Find("TxtShowTopItems").Text = "2"
                                CType(Find("ChkIncludeHeader"), CheckBox).Checked = True
                                CType(Find("ChkIncludeDescription"), CheckBox).Checked = False
                            End Sub)

        Assert.True(Run(Synch))
        Assert.Equal("<font size=2 color=#666666>News</font><br>All the news<br><br>" &
                     " <a href=""http://a/1"" target=_blank>One</a><br> <a href=""http://a/2"" target=_blank>Two</a><br>",
                     Synch.GetHtmlForPopup())
    End Sub

    <Fact>
    Public Sub DownloadWebPage_SavesThePageIntoAZip()
        File.WriteAllText(Path.Combine(Site, "page.htm"), "<p>saved</p>")
        Dim Output As String = Directory.CreateDirectory(Path.Combine(Root, "out")).FullName
        Dim Synch As DownloadHTTP = Prepare(New DownloadHTTP)
        Synch.SourceURL = Url("page.htm")
        Synch.SaveResponseToDisk = True
        Synch.DestinationDirectory = Output
        ' With compression on, the only file in Output is page.zip, and the page sits inside as
        ' the entry "Download Web Page.htm".
        Synch.Compress = True
        Synch.CompressedFileName = "page"

        Run(Synch)

        Assert.Equal({"page.zip"}, Directory.GetFiles(Output).Select(Function(F) Path.GetFileName(F)).ToArray())
        Using Zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(Path.Combine(Output, "page.zip"))
            Dim Entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = Zip.GetEntry("Download Web Page.htm")
            Assert.NotNull(Entry)
            Using R As New StreamReader(Zip.GetInputStream(Entry))
                Assert.Equal("<p>saved</p>", R.ReadToEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FormatDownloadedHTML_EntirePageWinsOverTheRegexAndABadRegexKeepsThePage()
        Dim Synch As New DownloadHTTP
        Synch.EmailRegexInput = "b+"
        ' With EmailEntirePage at its default, the regex is ignored and the whole input comes
        ' back.
        Assert.Equal("abba", Synch.FormatDownloadedHTML("abba"))
        Synch.EmailEntirePage = False
        ' Once the entire page is off, "b+" applied to "abba" keeps only "bb".
        Assert.Equal("bb", Synch.FormatDownloadedHTML("abba"))
        Synch.EmailRegexInput = "("
        ' "(" is not a valid pattern; instead of throwing, the whole page is returned.
        Assert.Equal("abba", Synch.FormatDownloadedHTML("abba"))
    End Sub

    <Fact>
    Public Sub DownloadWebPage_LastPageIsKeptAcrossSaveAndLoad()
        Dim Page As String = Path.Combine(Site, "status.htm")
        File.WriteAllText(Page, "up")
        Dim Synch As DownloadHTTP = Prepare(New DownloadHTTP)
        Synch.SourceURL = Url("status.htm")
        Assert.True(Run(Synch))
        Synch.SaveToDisk()

        ' LoadSynchFromDisk is given instances of the known transport types to load from. The
        ' result is cast to DownloadHTTP.
        Dim Types As New ArrayList From {New DownloadHTTP, New RssFeedBase}
        Dim Loaded As DownloadHTTP = CType(TorteTo.SynchronizeBase.LoadSynchFromDisk(Synch.StoragePathOnDisk, Types), DownloadHTTP)
        ' The loaded copy keeps the last page ("up"), so an unchanged page is not significant
        ' until the page changes to "down".
        Assert.False(Run(Loaded))
        File.WriteAllText(Page, "down")
        Assert.True(Run(Loaded))
    End Sub
End Class
