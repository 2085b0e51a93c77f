Imports System.Windows.Forms
Imports Xunit
Imports WLWRelatedPost.FenneDor
Imports WLWRelatedPost.Tests.FenneDorFeedTests

Public Class FenneDorEntryListTests
    <Theory>
    <InlineData("Title like 'ABC'", "abc first|Second Abc")>
    <InlineData("Description like 'needle'", "plain")>
    Public Sub BindingSourceFilter_KeepsOnlyMatchingEntries_AndRemoveFilterShowsAllAgain(filter As String, expected As String)
        Dim feed As New Rss.RssFeed()
        feed.Load(Reader(Doc("rss", "F", Item("abc first"), Item("plain", "<description>hay NEEDLE hay</description>"), Item("Second Abc"), Item("none"))))
        Dim source As New BindingSource()
        source.DataSource = feed.Entries
        ' This first filter matches only "none". The filter under test then sets Filter again, and
        ' the expected titles leave "none" out, so the second filter must replace the first rather
        ' than add to it.
        source.Filter = "Title like 'none'"
        source.Filter = filter
        ' The filter matches case-insensitively anywhere in the field: 'ABC' keeps "abc first" and
        ' "Second Abc", and 'needle' keeps the item whose description holds "NEEDLE".
        Assert.Equal(expected.Split("|"c), Titles(source))
        source.RemoveFilter()
        Assert.Equal({"abc first", "plain", "Second Abc", "none"}, Titles(source))
    End Sub
End Class
