''' <summary>
''' Tests the PIN button over real async postbacks, and checks that the PIN file gains a line only
''' for an account the directory accepts.
''' </summary>
Public Class GeneratePinTests

    <Fact>
    Public Sub GoodAccountGetsOnePinAndTheButtonHides()
        LoginPage.ForgetPin("CORP\alice")
        Dim answer As String = New LoginPage().Click("GeneratePinNoButton", "CORP\alice", "Wonder<land1")
        Assert.Matches("^Status: Your ScramblePad pin number is \d{4}\.$", LoginPage.Status(answer))
        ' The delta re-renders the panel that WrapInPanel named after the button, and that panel
        ' now carries the hidden button.
        Assert.Contains("|updatePanel|GeneratePinNoButtonPanel||", answer)

        ' Accounts compare without case, so the other casing still finds the stored line and no
        ' second PIN is made.
        answer = New LoginPage().Click("GeneratePinNoButton", "corp\ALICE", "Wonder<land1")
        Assert.Equal("Status: A pin number already exists for this account.", LoginPage.Status(answer))
    End Sub

    <Fact>
    Public Sub RefusesWrongOrMissingCredentialsAndStoresNothing()
        LoginPage.ForgetPin("CORP\bob")
        Dim page As New LoginPage()
        ' Passwords compare exactly, so a change of case in one letter is enough to refuse it.
        Assert.Equal("Status: Invalid user name or password.", LoginPage.Status(page.Click("GeneratePinNoButton", "CORP\bob", "builder#42")))
        Assert.Equal("Status: Please enter your user name and password.", LoginPage.Status(page.Click("GeneratePinNoButton", "CORP\bob", "")))
        Assert.Equal("Status: Please enter your user name as domain\user name.", LoginPage.Status(page.Click("GeneratePinNoButton", "bob", "Builder#42")))
        Assert.DoesNotContain("CORP\bob", LoginPage.StoredPins(), StringComparison.OrdinalIgnoreCase)
    End Sub

End Class
