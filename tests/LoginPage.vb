' The tests share one site and its PIN file, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One fresh load of the served login page, and its buttons clicked as the browser clicks them:
''' async postbacks that carry the page's own hidden fields.
''' </summary>
Public Class LoginPage

    Private Shared ReadOnly PageUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080") & "/logins/scramblead.aspx"

    ''' <summary>
    ''' The site writes its PINs here; tests/bin/Debug/net48 is four folders below the root.
    ''' </summary>
    Private Shared ReadOnly PinFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "pins.txt")

    Public ReadOnly Html As String
    Public Property AuthCookie As String

    Public Sub New()
        Using client As New WebClient()
            Html = client.DownloadString(PageUrl)
        End Using
    End Sub

    ''' <summary>
    ''' The letter shown under each digit, in digit order.
    ''' </summary>
    Public Function Letters() As String()
        Return (From m As Match In Regex.Matches(Html, "<span id=""Letter\d""[^>]*>([^<]*)</span>") Select m.Groups(1).Value).ToArray()
    End Function

    Public Function Typed(pin As String) As String
        Return String.Concat(From digit As Char In pin Select Letters()(Val(digit)))
    End Function

    ''' <summary>
    ''' Returns the delta answer; AuthCookie holds the forms-authentication cookie, if one was set.
    ''' </summary>
    Public Function Click(button As String, userName As String, password As String, Optional pin As String = "") As String
        Dim fields As New NameValueCollection()
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        fields("RadScriptManager1") = button & "Panel|" & button
        fields("__EVENTTARGET") = button
        fields("__ASYNCPOST") = "true"
        fields("UserID") = userName
        fields("Password") = password
        fields("PinNo") = pin
        Using client As New WebClient()
            client.Headers.Add("X-MicrosoftAjax", "Delta=true")
            Dim answer As String = Text.Encoding.UTF8.GetString(client.UploadValues(PageUrl, fields))
            AuthCookie = client.ResponseHeaders("Set-Cookie")
            Return answer
        End Using
    End Function

    Public Shared Function Status(answer As String) As String
        Return Regex.Match(answer, "Status: [^<]*").Value
    End Function

    ''' <summary>
    ''' Drops the account's line from the PIN file, so a test starts as if no PIN was ever made.
    ''' </summary>
    Public Shared Sub ForgetPin(account As String)
        If File.Exists(PinFile) Then
            File.WriteAllLines(PinFile, File.ReadAllLines(PinFile).Where(Function(line) Not line.StartsWith(account & vbTab, StringComparison.OrdinalIgnoreCase)))
        End If
    End Sub

    Public Shared Function StoredPins() As String
        Return If(File.Exists(PinFile), File.ReadAllText(PinFile), "")
    End Function

End Class
