Imports System.Text.RegularExpressions

Namespace RssFeed
    ''' <summary>
    ''' Turns a downloaded RSS document into an HTML fragment by overriding FormatDownloadedHTML,
    ''' steered by the inherited settings LimitRegexItems, EmailEntirePage, ShowDescriptionInfo and
    ''' ShowHeaderInfo.
    ''' </summary>
    Public Class RssFeedBase
        Inherits DownloadHTTP.DownloadHTTP

#Region "Constructor"

        Public Sub New()
        End Sub

#End Region

#Region "Properties"

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "RSS Feed"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Downloads and parses the specified RSS (Really Simple Syndication) feed"
            End Get
        End Property

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Builds the item list first, then optionally puts a channel header in front of it; any
        ''' failure outside the header block returns the raw input unchanged.
        ''' </summary>
        Public Overrides Function FormatDownloadedHTML(ByVal FullHTML As String) As String
            Dim LimitItems As Integer = Me.LimitRegexItems
            ' A zero or negative limit, or the full-page mode, means a cap of 10000 items.
            If LimitItems <= 0 OrElse Me.EmailEntirePage Then LimitItems = 10000
            Dim result As String = ""
            Try
                Dim itemCount As Integer = 0
                ' The lazy, Singleline pattern matches each item separately even when it spans
                ' several lines, and it ignores tag case.
                For Each matchResult As Match In Regex.Matches(FullHTML, "<item>(?<content>.*?)\</item>", System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    itemCount += 1
                    ' The counter goes up before the check, so with a limit of 3 and five items,
                    ' the fourth match makes itemCount 4 and stops the loop.
                    If itemCount > LimitItems Then Exit For
                    ' The whole match, including the item tags, is passed on, and GetRssComponent
                    ' searches inside it.
                    Dim iContent As String = matchResult.Value
                    Dim ItemTitle As String = GetRssComponent(iContent, "title")
                    Dim ItemDescription As String = GetRssComponent(iContent, "description")
                    Dim ItemLink As String = GetRssComponent(iContent, "link")
                    ' Because matching ignores case, "pubdate" also finds the usual pubDate
                    ' element.
                    Dim ItemPubdate As String = GetRssComponent(iContent, "pubdate")

                    ' Detailed mode shows title, date, description and a Read More link for each
                    ' item; otherwise each item becomes one linked title line.
                    If Me.EmailEntirePage Or Me.ShowDescriptionInfo Then
                        If ItemTitle <> "" Then result &= "<b>" + ItemTitle + "</b><br>"
                        If ItemPubdate <> "" Then result &= "<i>" + ItemPubdate + "</i><br>"
                        If ItemDescription <> "" Then result &= ItemDescription
                        If ItemLink <> "" Then result &= " <a href=""" + ItemLink + """ target=_blank>Read More...</a>"
                        result &= "<br><br>"
                    Else
                        If ItemLink <> "" Then
                            result &= " <a href=""" + ItemLink + """ target=_blank>" + ItemTitle + "</a>"
                        Else
                            result &= ItemTitle
                        End If
                        result &= "<br>"
                    End If
                Next matchResult
                ' The header is built after the loop so that it can be put in front of the
                ' finished item list.
                If Me.EmailEntirePage Or Me.ShowHeaderInfo Then
                    Try
                        ' Only the first channel is used, and its title and description are the
                        ' first such elements found anywhere inside it.
                        Dim ThisMatch As Match = Regex.Match(FullHTML, "<channel>(?<content>.*?)\</channel>", System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        Dim channelHeaderContent As String = ""
                        If ThisMatch IsNot Nothing AndAlso ThisMatch.Success Then
                            Dim ChannelHeaderMatch As String = ThisMatch.Value
                            Dim RssTitle As String = GetRssComponent(ChannelHeaderMatch, "title")
                            Dim RssDescription As String = GetRssComponent(ChannelHeaderMatch, "description")
                            channelHeaderContent = "<font size=2 color=#666666>" + RssTitle + "</font><br>" + RssDescription
                            ' The image is searched in the whole document, not just within the
                            ' channel match.
                            Dim ImageMatch As Match = Regex.Match(FullHTML, "<image>(?<content>.*?)\</image>", System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                            If ImageMatch IsNot Nothing AndAlso ImageMatch.Success Then
                                Dim ImageContent As String = ImageMatch.Value
                                Dim ImageUrl As String = GetRssComponent(ImageContent, "url")
                                Dim ImageTitle As String = GetRssComponent(ImageContent, "title")
                                Dim ImageLink As String = GetRssComponent(ImageContent, "link")
                                ' The image is added only when it has a url; an empty title or
                                ' link still produces the anchor.
                                If ImageUrl <> "" Then
                                    channelHeaderContent &= "<br><a title=""" + ImageTitle + """ href=""" + ImageLink + """ target=_blank><img alt=""" + ImageTitle + """ src=""" + ImageUrl + """ style=""border:none""></a>"
                                End If
                            End If
                            result = channelHeaderContent & "<br><br>" & result
                        End If
                    Catch ex As Exception
                        Trace.WriteLine("Could not get channel header content: " + ex.Message, "error")
                    End Try
                End If
                ' itemCount is zero only when no item matched at all.
                If itemCount = 0 Then
                    Trace.WriteLine("No regular expression matches were found for expression '" & Me.EmailRegexInput & "'", "info")
                End If
                Return result
            Catch ex As Exception
                Trace.WriteLine("The Rss Feed expression could not be parsed (" + ex.Message + "). Please adjust your settings", "error")
                Return FullHTML
            End Try
        End Function

#End Region

#Region "Private methods"

        ''' <summary>
        ''' Returns the untrimmed inner text of the first TagName element in Input, or "" when there
        ''' is none; for example "&lt;item&gt;&lt;title&gt;A&lt;/title&gt;&lt;/item&gt;" with
        ''' "title" gives "A". TagName goes into the pattern unescaped, and a tag that carries
        ''' attributes does not match.
        ''' </summary>
        Private Function GetRssComponent(ByVal Input As String, ByVal TagName As String) As String
            Dim thisMatch As Match = Regex.Match(Input, "(.*?)<" + TagName + ">(?<result>.*?)</" + TagName + ">(.*?)", System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If thisMatch.Success Then
                Return thisMatch.Result("${result}")
            End If
            Return ""
        End Function

#End Region

    End Class
End Namespace
