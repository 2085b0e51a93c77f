Imports Xunit
Imports WLWRelatedPost.FenneDor

Public Class SmokeTest
    <Fact>
    Public Sub ParsesDate()
        Assert.Equal(New Date(2024, 1, 2, 15, 0, 0, DateTimeKind.Utc), Feed.ParseDate("Tue, 02 Jan 2024 10:00:00 EST"))
    End Sub
End Class
