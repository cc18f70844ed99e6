'Runs the plugin as the host joins it, against the quote site stand-in reached through the proxy.
Public Class PluginTests
    Implements IDataService

    Private Const SitePort As Integer = 18079
    ''' <summary>
    ''' Shared initializer that runs StartSite once, when the class is first used, so all tests
    ''' share one site thread.
    ''' </summary>
    Private Shared ReadOnly site As Threading.Thread = StartSite()

    Private ReadOnly registered As New List(Of String)
    ''' <summary>
    ''' Keeps every write, even an unchanged one (Host.SetValue skips those), so a test can remove a
    ''' key and see whether the next update writes it again.
    ''' </summary>
    Private ReadOnly values As New Dictionary(Of String, Object)

    Public Sub RegisterVariable(ByVal group As Object, ByVal id As String, ByVal path As String) Implements IDataService.RegisterVariable
        registered.Add(group & " " & id & " " & path)
    End Sub

    Public Sub SetValue(ByVal id As String, ByVal value As Object) Implements IDataService.SetValue
        values(id) = value
    End Sub

    Private Shared Function StartSite() As Threading.Thread
        ' The site's Main loops forever, so the thread is marked background to stop it from
        ' keeping the test process alive.
        Dim thread As New Threading.Thread(Sub() QuoteSite.QuoteSite.Main({SitePort.ToString()})) With {.IsBackground = True}
        thread.Start()
        ' Gives the listener a second to start before the first test sends a request.
        Threading.Thread.Sleep(1000)
        Return thread
    End Function

    Private Function NewPlugin(ByVal settings As Object, Optional ByVal proxyPort As Integer = SitePort) As RandomQuote.Plugin
        ' DefaultWebProxy is process-wide, so each plugin built here replaces the proxy for every
        ' request; a test passes another port to leave the site unreachable.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & proxyPort)
        ' Settings are handed in before RegisterData, in the same order the Host uses.
        Dim plugin As New RandomQuote.Plugin With {.Settings = settings}
        plugin.RegisterData(Me)
        Return plugin
    End Function

    <Fact>
    Public Sub RegisterDataRegistersFiveVariablesInGroupAndUpdatesEverySecond()
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings)
        ' Each id is prefixed with the group, each path uses backslashes, and the order must match
        ' exactly.
        Assert.Equal({"RandomQuote RandomQuote.QuoteID RandomQuote\QuoteID",
                      "RandomQuote RandomQuote.QuoteScore RandomQuote\QuoteScore",
                      "RandomQuote RandomQuote.QuoteText RandomQuote\QuoteText",
                      "RandomQuote RandomQuote.Settings.RefreshTime RandomQuote\Settings\RefreshTime",
                      "RandomQuote RandomQuote.Settings.MinimumScore RandomQuote\Settings\MinimumScore"}, registered)
        Assert.Equal("RandomQuote", plugin.Group)
        Assert.Equal(1000, plugin.UpdateInterval)
    End Sub

    <Fact>
    Public Sub FirstUpdatePublishesSettingsAndAQualifyingQuoteDecoded()
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings With {.MinimumScore = 500})
        plugin.UpdateData(Me)
        ' RefreshTime was left unset, so its default of 300 is published alongside the chosen
        ' MinimumScore.
        Assert.Equal(300, values("RandomQuote.Settings.RefreshTime"))
        Assert.Equal(500, values("RandomQuote.Settings.MinimumScore"))
        Assert.Equal(2044, values("RandomQuote.QuoteID"))
        Assert.Equal(640, values("RandomQuote.QuoteScore"))
        ' The site HTML-encodes each line and joins them with "<br />", so the plugin is expected
        ' to decode the entities and turn each break into a line feed.
        Assert.Equal("<mira> I fixed the bug & broke two more" & vbLf & "<ole> that's ""progress""", values("RandomQuote.QuoteText"))
    End Sub

    <Fact>
    Public Sub AtMinimumScoreZeroPicksFromTheWholeRandomPage()
        ' RefreshTime 1 makes every call read the page again, so sixty random reads are expected
        ' to reach all four IDs.
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings With {.MinimumScore = 0, .RefreshTime = 1})
        Dim picked As New SortedSet(Of Integer)
        For i As Integer = 1 To 60
            plugin.UpdateData(Me)
            picked.Add(values("RandomQuote.QuoteID"))
        Next
        Assert.Equal({1017, 2044, 3105, 4211}, picked)
    End Sub

    <Fact>
    Public Sub ReadsAgainOnlyAfterRefreshTimeCalls()
        ' With RefreshTime 3, call 1 reads, calls 2 and 3 write no ID, and call 4 reads again.
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings With {.RefreshTime = 3})
        plugin.UpdateData(Me)
        Assert.True(values.Remove("RandomQuote.QuoteID"))
        plugin.UpdateData(Me)
        plugin.UpdateData(Me)
        Assert.False(values.ContainsKey("RandomQuote.QuoteID"))
        plugin.UpdateData(Me)
        Assert.True(values.ContainsKey("RandomQuote.QuoteID"))
    End Sub

    <Fact>
    Public Sub WithNoQuoteAtMinimumScorePublishesTheHighestScored()
        ' No quote reaches 100000, so the highest-scored quote, 2044 with 640, is expected instead
        ' of none.
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings With {.MinimumScore = 100000})
        plugin.UpdateData(Me)
        Assert.Equal(2044, values("RandomQuote.QuoteID"))
        Assert.Equal(640, values("RandomQuote.QuoteScore"))
    End Sub

    <Fact>
    Public Sub UnreachableSitePublishesZeroQuote()
        ' Nothing answers on port 1, so the failed read is expected to publish 0, 0 and Nothing
        ' rather than throw.
        Dim plugin As RandomQuote.Plugin = NewPlugin(New RandomQuote.MySettings, 1)
        plugin.UpdateData(Me)
        Assert.Equal(0, values("RandomQuote.QuoteID"))
        Assert.Equal(0, values("RandomQuote.QuoteScore"))
        Assert.Null(values("RandomQuote.QuoteText"))
    End Sub

    <Fact>
    Public Sub PanelShowsAndEditsThePluginsOwnSettings()
        Dim settings As New RandomQuote.MySettings With {.RefreshTime = 20}
        Dim plugin As RandomQuote.Plugin = NewPlugin(settings)
        Dim panel As Windows.Forms.Control = plugin.ConfigPanel
        Dim refreshTime As Windows.Forms.Control = panel.Controls("txtRefreshTime")
        Dim minimumScore As Windows.Forms.Control = panel.Controls("txtMinimumScore")
        Assert.Equal("20", refreshTime.Text)
        Assert.Equal("1", minimumScore.Text)

        ' The text boxes write straight into the settings object that was handed in.
        refreshTime.Text = "7"
        minimumScore.Text = "50"
        Assert.Equal(7, settings.RefreshTime)
        ' Text that is not a number leaves the last good value in place.
        refreshTime.Text = "seven"
        Assert.Equal(7, settings.RefreshTime)
        ' Zero is expected to be published as 1 once an update runs.
        refreshTime.Text = "0"
        plugin.UpdateData(Me)
        Assert.Equal(1, values("RandomQuote.Settings.RefreshTime"))
        Assert.Equal(50, values("RandomQuote.Settings.MinimumScore"))
    End Sub

End Class
