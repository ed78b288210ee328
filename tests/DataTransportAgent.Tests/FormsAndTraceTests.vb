Imports Xunit
Imports SydaRa.IO

Public Class FormsAndTraceTests

    ''' <summary>
    ''' Each call makes a new folder under the temp path. The caller deletes it.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim D As String = IO.Path.Combine(IO.Path.GetTempPath(), "dta-fw-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(D)
        Return D
    End Function

    <Fact>
    Public Sub SettingsAreSavedAtOnceAndReadBackByANewInstance()
        ' Mono puts LocalApplicationData under XDG_DATA_HOME, read at each call.
        Dim Old As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Dim Folder As String = TempFolder()
        ' Pointing XDG_DATA_HOME at the temp folder moves the settings file under it. Finally
        ' restores the old value so other tests see the usual location.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Folder)
        Try
            Dim S As New SydaRa.Forms.Settings
            ' An unknown key returns the default that is passed in.
            Assert.Equal("Default", S.GetSetting(DayOfWeek.Monday, "Default"))
            S.SetSetting(DayOfWeek.Monday, "Blue")
            ' The file exists straight after SetSetting, with no separate save call.
            Assert.True(IO.File.Exists(IO.Path.Combine(Folder, Application.ProductName, "Settings.xml")))
            ' A new instance must read the value back from the file.
            Dim Again As New SydaRa.Forms.Settings
            Assert.Equal("Blue", Again.GetSetting(DayOfWeek.Monday, "Default"))
            Assert.Equal("", Again.GetSetting(DayOfWeek.Tuesday, ""))
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Old)
            IO.Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub TraceTypeListenerCollectsOnlyItsCategoryAndRaisesErrorFound()
        ' Only lines whose category is "error" are collected. "Error" matches too, so the
        ' comparison ignores case, while uncategorised and "info" lines are skipped. ErrorFound is
        ' raised once, with True.
        Dim L As New Trace.TraceTypeListener("error")
        Dim Raised As New List(Of Boolean)
        AddHandler L.ErrorFound, Sub(HasError) Raised.Add(HasError)
        L.WriteLine("plain line")
        L.WriteLine("just so you know", "info")
        Assert.False(L.HasError)
        L.WriteLine("the source could not be opened", "Error")
        Assert.True(L.HasError)
        Assert.Equal({True}, Raised.ToArray())
        Dim Item As Trace.TraceTypeListener.ErrorLogItem = CType(Assert.Single(L.Errors), Trace.TraceTypeListener.ErrorLogItem)
        Assert.Equal("the source could not be opened", Item.Message)
        Assert.False(Item.NotificationSent)
        Assert.True(Date.Now.Subtract(Item.WhenOccurred).TotalMinutes < 1)
    End Sub

    <Fact>
    Public Sub HTMLTraceListenerWritesTheLogFile()
        Dim Folder As String = TempFolder()
        Try
            ' The "Log" folder does not exist yet, so the listener must create it before writing.
            Dim File As String = IO.Path.Combine(Folder, "Log", "Log20240101.htm")
            Dim L As New Trace.HTMLTraceListener(File, 30000, "Agent Log")
            L.WriteLine("Copied <3> files")
            L.WriteLine("Could not connect", "error")
            Dim Html As String = IO.File.ReadAllText(File)
            ' A leading byte order mark is trimmed before the check.
            Assert.StartsWith("<html>", Html.TrimStart(ChrW(&HFEFF)))
            Assert.Contains("<h3>Agent Log</h3>", Html)
            ' Message text is HTML-escaped. An "error" line also gets its own div class and a time
            ' span.
            Assert.Contains("Copied &lt;3&gt; files</div>", Html)
            Assert.Matches("<div class=""error""><span>[^<]+</span> Could not connect</div>", Html)
        Finally
            IO.Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub HTMLTraceListenerDropsTheOldestLinesPastMaxSize()
        Dim Folder As String = TempFolder()
        Try
            Dim File As String = IO.Path.Combine(Folder, "Log.htm")
            ' A maximum size of 1 keeps the file at 1024 bytes or less, as the assertion below
            ' checks. The oldest lines are dropped, while the page head and the newest line stay.
            Dim L As New Trace.HTMLTraceListener(File, 1, "")
            For I As Integer = 1 To 60
                L.WriteLine("line number " & I)
            Next
            Dim Html As String = IO.File.ReadAllText(File)
            Assert.True(New IO.FileInfo(File).Length <= 1024)
            Assert.Contains("<body>", Html)
            Assert.Contains("line number 60<", Html)
            ' The trailing "<" stops "line number 10" to "19" from matching.
            Assert.DoesNotContain("line number 1<", Html)
        Finally
            IO.Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ListViewSortsNumericColumnsByValueAndTextColumnsByText()
        Using L As New SydaRa.Forms.Controls.ListView
            L.Columns.Add("Order")
            L.Columns.Add("Name")
            For Each N As String In {"10", "2", "100"}
                L.Items.Add(New ListViewItem({N, N}))
            Next
            ' The column types are set after the items are added, so the sort must read them when
            ' it runs.
            L.ColumnTypes(0) = SydaRa.Forms.Controls.ListView.ColumnType.Numeric
            L.ColumnTypes(1) = SydaRa.Forms.Controls.ListView.ColumnType.Text
            Dim Texts = Function() L.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray()

            ' Numeric sorting gives 2, 10, 100. Text sorting on column 1 compares characters,
            ' which gives "10", "100", "2".
            L.Sort(0)
            Assert.Equal({"2", "10", "100"}, Texts())
            L.Sort(1)
            Assert.Equal({"10", "100", "2"}, Texts())
            ' The next sort of a column turns its last order round.
            L.Sort(0)
            ' Column 0 was last sorted ascending. Sorting it again reverses that order, even
            ' though column 1 was sorted in between.
            Assert.Equal({"100", "10", "2"}, Texts())
            Assert.Equal(0, L.CurrentSortColumn)
            Assert.Equal(SortOrder.Descending, L.CurrentSortOrder)
            Assert.Equal(SortOrder.Descending, L.ColumnSorts(0))
        End Using
    End Sub

End Class
