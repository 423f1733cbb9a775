''' <summary>
''' Code-behind of the ScramblePad login page. The page class in scramblead.aspx.vb builds the
''' controls and assigns them to these fields; the handlers check the domain account and the PIN
''' typed as the letters shown under its digits.
''' </summary>
Public Class logins_scramblead
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As HtmlHead
    Protected WithEvents litHead As Literal
    Protected WithEvents RadCodeBlock1 As Telerik.Web.UI.RadCodeBlock
    Protected WithEvents RadScriptManager1 As Telerik.Web.UI.RadScriptManager
    Protected WithEvents Timer1 As System.Web.UI.Timer
    Protected WithEvents Timer2 As System.Web.UI.Timer
    Protected WithEvents RadAjaxManager1 As Telerik.Web.UI.RadAjaxManager
    Protected WithEvents DialogTitleLabel As Label
    Protected WithEvents Logo As HtmlImage
    Protected WithEvents ShowDomains As HtmlGenericControl
    Protected WithEvents UserID As Telerik.Web.UI.RadSearchBox
    Protected WithEvents HideDomains As HtmlGenericControl
    Protected WithEvents UserID2 As TextBox
    Protected WithEvents Password As TextBox
    Protected WithEvents PinNo As TextBox
    Protected WithEvents LogonButton As LinkButton
    Protected WithEvents Number0 As Label
    Protected WithEvents Number1 As Label
    Protected WithEvents Number2 As Label
    Protected WithEvents Number3 As Label
    Protected WithEvents Number4 As Label
    Protected WithEvents Number5 As Label
    Protected WithEvents Number6 As Label
    Protected WithEvents Number7 As Label
    Protected WithEvents Number8 As Label
    Protected WithEvents Number9 As Label
    Protected WithEvents Letter0 As Label
    Protected WithEvents Letter1 As Label
    Protected WithEvents Letter2 As Label
    Protected WithEvents Letter3 As Label
    Protected WithEvents Letter4 As Label
    Protected WithEvents Letter5 As Label
    Protected WithEvents Letter6 As Label
    Protected WithEvents Letter7 As Label
    Protected WithEvents Letter8 As Label
    Protected WithEvents Letter9 As Label
    Protected WithEvents GeneratePinNoButton As LinkButton
    Protected WithEvents StatusLabel As Label
    Protected WithEvents LogonButton2 As LinkButton
    Protected WithEvents form1 As HtmlForm

    ''' <summary>
    ''' Mono's Control has no ValidateRequestMode, so this takes the page class's assignment.
    ''' </summary>
    Protected Shadows Property ValidateRequestMode As ValidateRequestMode

    ''' <summary>
    ''' One lock for every read and write of the PIN file, across all requests.
    ''' </summary>
    Private Shared ReadOnly PinFileLock As New Object()

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim showSearchBox As Boolean = CBool(WebConfigurationManager.AppSettings("ShowDomains"))
        ShowDomains.Visible = showSearchBox
        HideDomains.Visible = Not showSearchBox
        ' The labels keep their letters in view state, so a postback reads back the pad it showed.
        If Not IsPostBack Then
            FillLetters()
        End If
    End Sub

    Private Sub GeneratePinNoButton_Click(sender As Object, e As EventArgs) Handles GeneratePinNoButton.Click
        Dim problem As String = MissingInput(False)
        If problem IsNot Nothing Then
            StatusLabel.Text = problem
        ElseIf Not IsValidAccount() Then
            StatusLabel.Text = "Status: Invalid user name or password."
        Else
            Dim pin As String = StoreNewPin(EnteredUserName())
            If pin Is Nothing Then
                StatusLabel.Text = "Status: A pin number already exists for this account."
            Else
                StatusLabel.Text = "Status: Your ScramblePad pin number is " & pin & "."
                GeneratePinNoButton.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Quick checks only; the directory is asked in LogonButton2_Click, which the start-up script
    ''' reaches after showing the checking status.
    ''' </summary>
    Private Sub LogonButton_Click(sender As Object, e As EventArgs) Handles LogonButton.Click
        Dim problem As String = MissingInput(True)
        If problem IsNot Nothing Then
            StatusLabel.Text = problem
        Else
            ScriptManager.RegisterStartupScript(Page, GetType(logins_scramblead), "clickLogonButton2", "clickLogonButton2();", True)
        End If
    End Sub

    Private Sub LogonButton2_Click(sender As Object, e As EventArgs) Handles LogonButton2.Click
        If Not IsValidAccount() Then
            StatusLabel.Text = "Status: Invalid user name or password."
            Return
        End If
        Dim pin As String = StoredPin(EnteredUserName())
        If pin Is Nothing Then
            StatusLabel.Text = "Status: Please generate an initial pin number first."
        ElseIf TypedPin() <> pin Then
            StatusLabel.Text = "Status: Invalid pin number."
        Else
            FormsAuthentication.RedirectFromLoginPage(EnteredUserName(), False)
        End If
    End Sub

    Private Function LetterLabels() As Label()
        Return New Label() {Letter0, Letter1, Letter2, Letter3, Letter4, Letter5, Letter6, Letter7, Letter8, Letter9}
    End Function

    ''' <summary>
    ''' Ten distinct capitals: each letter taken is removed from those left to pick.
    ''' </summary>
    Private Sub FillLetters()
        Dim letters As New List(Of Char)("ABCDEFGHIJKLMNOPQRSTUVWXYZ")
        Dim picker As New Random()
        For Each letterLabel As Label In LetterLabels()
            Dim index As Integer = picker.Next(letters.Count)
            letterLabel.Text = letters(index)
            letters.RemoveAt(index)
        Next
    End Sub

    ''' <summary>
    ''' Turns each typed letter back into the digit it stands under; Nothing when a letter is not
    ''' on the pad.
    ''' </summary>
    Private Function TypedPin() As String
        Dim labels As Label() = LetterLabels()
        Dim digits As String = ""
        For Each typed As Char In PinNo.Text
            Dim digit As Integer = Array.FindIndex(labels, Function(l) String.Equals(l.Text, typed.ToString(), StringComparison.OrdinalIgnoreCase))
            If digit < 0 Then
                Return Nothing
            End If
            digits &= digit.ToString()
        Next
        Return digits
    End Function

    ''' <summary>
    ''' Only one of the two user name inputs is shown, so only that one holds what was typed.
    ''' </summary>
    Private Function EnteredUserName() As String
        If ShowDomains.Visible Then
            Return UserID.Text
        End If
        Return UserID2.Text
    End Function

    ''' <summary>
    ''' The status that asks for what is missing, or Nothing when all is there.
    ''' </summary>
    Private Function MissingInput(needsPin As Boolean) As String
        If EnteredUserName() = "" OrElse Password.Text = "" OrElse (needsPin AndAlso PinNo.Text = "") Then
            Return If(needsPin, "Status: Please enter your user name, password and pin.", "Status: Please enter your user name and password.")
        End If
        If Not EnteredUserName().Contains("\") Then
            Return "Status: Please enter your user name as domain\user name."
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits the user name at its first backslash into domain and user, and asks the domain.
    ''' </summary>
    Private Function IsValidAccount() As Boolean
        Dim parts As String() = EnteredUserName().Split(New Char() {"\"c}, 2)
        If parts.Length < 2 Then
            Return False
        End If
        Using context As New PrincipalContext(ContextType.Domain, parts(0))
            Return context.ValidateCredentials(parts(1), Password.Text)
        End Using
    End Function

    Private Function PinFilePath() As String
        Return Server.MapPath("~/App_Data/pins.txt")
    End Function

    ''' <summary>
    ''' The PIN file holds one account and its PIN a line, separated by a tab.
    ''' </summary>
    Private Function StoredPin(account As String) As String
        SyncLock PinFileLock
            If Not File.Exists(PinFilePath()) Then
                Return Nothing
            End If
            For Each line As String In File.ReadAllLines(PinFilePath())
                Dim fields As String() = line.Split(ControlChars.Tab)
                If String.Equals(fields(0), account, StringComparison.OrdinalIgnoreCase) Then
                    Return fields(1)
                End If
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores a random four-digit PIN for the account and returns it, or returns Nothing when the
    ''' account has one already.
    ''' </summary>
    Private Function StoreNewPin(account As String) As String
        SyncLock PinFileLock
            If StoredPin(account) IsNot Nothing Then
                Return Nothing
            End If
            Dim pin As String = New Random().Next(10000).ToString("0000")
            Directory.CreateDirectory(Path.GetDirectoryName(PinFilePath()))
            File.AppendAllText(PinFilePath(), account & ControlChars.Tab & pin & vbCrLf)
            Return pin
        End SyncLock
    End Function

End Class
