''' <summary>
''' Tests the two-step logon. LogonButton only checks that the input is there and well formed, and
''' its startup script then posts LogonButton2. LogonButton2 asks the directory, reads the typed
''' letters back through the pad and compares them with the stored PIN.
''' </summary>
Public Class LogonTests

    ''' <summary>
    ''' Gives the account a new PIN through the page and returns it.
    ''' </summary>
    Private Shared Function NewPin(account As String, password As String) As String
        ' Without this the page would refuse a second PIN, and the match would come back empty.
        LoginPage.ForgetPin(account)
        Return Regex.Match(New LoginPage().Click("GeneratePinNoButton", account, password), "pin number is (\d{4})").Groups(1).Value
    End Function

    <Fact>
    Public Sub LettersOfThePinSignTheUserIn()
        Dim pin As String = NewPin("CORP\alice", "Wonder<land1")
        Dim page As New LoginPage()
        ' Lowercase letters still count, because TypedPin matches the pad without case.
        Dim answer As String = page.Click("LogonButton", "CORP\alice", "Wonder<land1", page.Typed(pin).ToLower())
        Assert.Contains("|scriptStartupBlock|ScriptContentNoTags|clickLogonButton2();|", answer)

        ' Every Click reposts this page's first hidden fields, so the pad kept in view state is
        ' the one that Letters read.
        answer = page.Click("LogonButton2", "CORP\alice", "Wonder<land1", page.Typed(pin).ToLower())
        Assert.Contains("|pageRedirect||", answer)
        Assert.StartsWith(".MONOAUTH=", page.AuthCookie)
    End Sub

    <Fact>
    Public Sub WrongPinOrPasswordIsRefused()
        Dim pin As String = NewPin("CORP\bob", "Builder#42")
        ' Bumps the last digit with wraparound, so 4729 becomes 4720.
        Dim wrongPin As String = pin.Substring(0, 3) & ((Val(pin(3)) + 1) Mod 10).ToString()
        Dim page As New LoginPage()
        Dim offPad As Char = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".First(Function(letter) Not page.Letters().Contains(letter.ToString()))

        ' A wrong digit and a letter off the pad both end in the same refusal.
        For Each typed As String In {page.Typed(wrongPin), page.Typed(pin.Substring(0, 3)) & offPad}
            Dim answer As String = page.Click("LogonButton2", "CORP\bob", "Builder#42", typed)
            Assert.Equal("Status: Invalid pin number.", LoginPage.Status(answer))
            Assert.Null(page.AuthCookie)
        Next
        Assert.Equal("Status: Invalid user name or password.", LoginPage.Status(page.Click("LogonButton2", "CORP\bob", "Builder#43", page.Typed(pin))))
        Assert.Equal("Status: Please enter your user name, password and pin.", LoginPage.Status(page.Click("LogonButton", "CORP\bob", "Builder#42")))
        Assert.Equal("Status: Please enter your user name as domain\user name.", LoginPage.Status(page.Click("LogonButton", "bob", "Builder#42", page.Typed(pin))))
    End Sub

    <Fact>
    Public Sub AccountWithoutPinIsToldToGenerateOne()
        LoginPage.ForgetPin("CORP\bob")
        Dim page As New LoginPage()
        Assert.Equal("Status: Please generate an initial pin number first.", LoginPage.Status(page.Click("LogonButton2", "CORP\bob", "Builder#42", page.Typed("1234"))))
    End Sub

End Class
