''' <summary>
''' Checks a fresh page load: FillLetters draws ten distinct capitals without replacement, and only
''' one of the two user name boxes renders.
''' </summary>
Public Class PageTests

    <Fact>
    Public Sub OpensWithTenDistinctLettersAndOneUserNameBox()
        Dim page As New LoginPage()
        Dim letters As String() = page.Letters()
        Assert.Equal(10, letters.Length)
        Assert.All(letters, Sub(letter) Assert.Matches("^[A-Z]$", letter))
        Assert.Equal(10, letters.Distinct().Count())
        Assert.Equal(1, Regex.Matches(page.Html, "name=""UserID2?""").Count)
    End Sub

End Class
