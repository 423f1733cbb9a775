' Builds the whole control tree of a login page in code: a head with icon, stylesheet, script tags
' and inline styles, and a form with a user name field, password and pin boxes, a row of ten
' number/letter label pairs, a pin generation link, a status label and two logon links.
' FrameworkInitialize calls BuildControlTree, which appends literal markup and server controls to
' the page strictly in document order through IParserAccessor, so the order of calls is the order
' of the rendered HTML. Each instance Build helper creates a control and also stores it in the
' inherited member of the same name, which gives the base class typed access to it. The shared
' initialized flag and fileDependencies list are filled by the first constructed instance and
' reused by later ones. A RadAjaxManager decides which controls each partial postback redraws, and
' inline client script sends the Enter key in any input box to the logon link's postback.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page type served at ~/logins/scramblead.aspx; it inherits logins_scramblead and only
    ''' contributes the control tree and page plumbing, while every control it builds is reached
    ''' through inherited members.
    ''' </summary>
    <CompilerGlobalScope()>
    Public Class logins_scramblead_aspx
        Inherits Global.logins_scramblead

        ''' <summary>
        ''' Shared by all instances of the page; once it is True, later constructors skip building
        ''' the dependency list.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Wrapped dependency list computed in the constructor and attached to every instance in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared fileDependencies As Object

        ''' <summary>
        ''' Attached as onkeydown to UserID, UserID2, Password and PinNo; key code 13 (Enter) runs
        ''' clickLogonButton, and returning false stops the browser from also submitting the form
        ''' its default way.
        ''' </summary>
        Private Const EnterKeyScript As String = "if (event.keyCode == 13) { clickLogonButton(); return false; }"

        ''' <summary>
        ''' Sets the virtual path on every instance; the dependency list is built only on the first
        ''' construction, because the shared flag is checked first.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/logins/scramblead.aspx"
            If Not initialized Then
                ' VB array bounds are upper bounds, so New String(1) holds two slots: the .aspx
                ' file and its .vb file.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/logins/scramblead.aspx"
                dependencies(1) = "~/logins/scramblead.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds and is reassigned on every construction, not
            ' only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means ASP.NET does not attach Page_Load-style handlers by their method
        ''' names, so any page event handling must be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Joins parts with CRLF; an empty first or last part adds a leading or trailing line
        ''' break, e.g. Lines("", "a", "") gives CRLF &amp; "a" &amp; CRLF.
        ''' </summary>
        Private Shared Function Lines(ParamArray parts As String()) As String
            Return String.Join(vbCrLf, parts)
        End Function

        ''' <summary>
        ''' Closes the current box div and opens the next one with the given class, ending on a
        ''' 44-space indent for the next label; used between the ten number/letter pairs.
        ''' </summary>
        Private Shared Function BoxSeparator(cssClass As String) As String
            Return Lines("", Space(40) & "</div>", Space(40) & "<div class=""" & cssClass & """>", Space(44))
        End Function

        ''' <summary>
        ''' Children are added in the order they render: icon link, stylesheet, script tags, empty
        ''' title, the litHead literal, inline styles and finally the code block; moving a call
        ''' moves its output in the head.
        ''' </summary>
        Private Function BuildHead() As HtmlHead
            Dim pageHead As New HtmlHead("head")
            Head1 = pageHead
            pageHead.ID = "Head1"
            Dim parser As IParserAccessor = pageHead

            Dim iconLink As New HtmlLink()
            CType(iconLink, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            CType(iconLink, IAttributeAccessor).SetAttribute("type", "image/x-icon")
            ' The "~/" href is resolved against the application root when rendered, unlike the
            ' script src paths below, which are written out as given.
            iconLink.Href = "~/images/favicon.ico"
            parser.AddParsedSubObject(iconLink)

            Dim styleLink As New HtmlLink()
            styleLink.Href = "~/App_Themes/stylesheet-8000.css"
            CType(styleLink, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(styleLink, IAttributeAccessor).SetAttribute("type", "text/css")
            parser.AddParsedSubObject(styleLink)

            ' jQuery and the site script library load before the style block and the page's own
            ' functions.
            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                "    <script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>",
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>",
                "")))

            ' An empty title element, which gives Page.Title a place to write into.
            parser.AddParsedSubObject(New HtmlTitle())

            ' A Literal in the head exposed through litHead, so server code can emit extra head
            ' markup at request time.
            Dim headLiteral As New Literal()
            litHead = headLiteral
            headLiteral.ID = "litHead"
            parser.AddParsedSubObject(headLiteral)

            ' #centered is 500px wide and positioned at 50%/50%, and the -250px left margin (half
            ' the width) centres it horizontally; .titleHeader is 470px, 30px less than that
            ' width. box1 leaves out its right border so each next box's left border acts as the
            ' divider, and box2 draws all four sides to close the row.
            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                "<style type=""text/css"">",
                "    html, body, form",
                "    {",
                "        height: 100%;",
                "        margin: 0;",
                "        padding: 0;",
                "        overflow: hidden;",
                "    }",
                "    ",
                "    #centered",
                "    {",
                "        width: 500px;",
                "        position: absolute;",
                "        top: 50%;",
                "        left: 50%;",
                "        background-color: #cdcdcd;",
                "        padding: 1px;",
                "        margin: -200px auto auto -250px; /* text-align: center; */",
                "    }",
                "",
                "    .titleHeader {",
                "        text-align: right; ",
                "        vertical-align: top; ",
                "        width: 470px; /* needs to be 30px less than the #centered width above so it displays right aligned, cross browser*/",
                "    }",
                "    .box1",
                "    {",
                "        text-align: center;",
                "        position: relative;",
                "        font-size: 12px;",
                "        color: #545454;",
                "        width: 25px;",
                "        padding: 5px !important;",
                "        float: left;",
                "        text-align: center;",
                "        border-left: 1px solid #637e8c;",
                "        border-top: 1px solid #637e8c;",
                "        border-bottom: 1px solid #637e8c;",
                "        border-right: 0px;",
                "    }",
                "    ",
                "    .box2",
                "    {",
                "        position: relative;",
                "        font-size: 12px;",
                "        color: #545454;",
                "        width: 25px;",
                "        padding: 5px !important;",
                "        float: left;",
                "        text-align: center;",
                "        border: 1px solid #637e8c;",
                "    }",
                "</style>",
                "")))

            ' The client functions come last in the head, after the styles and libraries.
            parser.AddParsedSubObject(BuildCodeBlock())
            Return pageHead
        End Function

        ''' <summary>
        ''' clickLogonButton navigates to the href of LogonButton; an ASP.NET LinkButton renders a
        ''' javascript: postback URL there, so this fires the button's postback. clickLogonButton2
        ''' first writes a status message into StatusLabel, then does the same with the hidden
        ''' LogonButton2. getElementById needs these controls to render with their server IDs, which
        ''' holds while they sit directly in the form outside any naming container.
        ''' </summary>
        Private Function BuildCodeBlock() As Telerik.Web.UI.RadCodeBlock
            Dim codeBlock As New Telerik.Web.UI.RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = codeBlock
            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                "<script type=""text/javascript"">",
                "    function clickLogonButton() {",
                "        window.location.href = document.getElementById('LogonButton').href;",
                "    }",
                "",
                "    function clickLogonButton2() {",
                "        updateStatus('Status: Checking credentials.....');",
                "        window.location.href = document.getElementById('LogonButton2').href;",
                "    }",
                "",
                "    function updateStatus(strStatus) {",
                "        document.getElementById(""StatusLabel"").innerHTML = strStatus;",
                "        return true;",
                "    }",
                "  </script>",
                "")))
            Return codeBlock
        End Function

        ''' <summary>
        ''' Added first inside the form, ahead of the timers and the ajax manager that need a script
        ''' manager on the page; partial postbacks may run up to 3600 seconds.
        ''' </summary>
        Private Function BuildScriptManager() As Telerik.Web.UI.RadScriptManager
            Dim scriptManager As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        ''' <summary>
        ''' Shared, so it only builds the timer; callers store it in Timer1 or Timer2. Each timer
        ''' ticks every 1000 ms but starts disabled, so it posts nothing until server code sets
        ''' Enabled.
        ''' </summary>
        Private Shared Function BuildTimer(id As String) As System.Web.UI.Timer
            Dim pageTimer As New System.Web.UI.Timer()
            pageTimer.ID = id
            pageTimer.Interval = 1000
            pageTimer.Enabled = False
            Return pageTimer
        End Function

        ''' <summary>
        ''' Inline render mode wraps the updated control in a span instead of a div, so a link that
        ''' sits inside a table cell keeps its inline layout when it is redrawn.
        ''' </summary>
        Private Shared Function BuildUpdatedControl(controlID As String, inline As Boolean) As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = controlID
            If inline Then
                updated.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
            End If
            Return updated
        End Function

        ''' <summary>
        ''' Each setting means a partial postback started by ajaxControlID redraws every listed
        ''' control; with no updated controls passed, the setting holds an empty list.
        ''' </summary>
        Private Shared Function BuildAjaxSetting(ajaxControlID As String, ParamArray updatedControls As Telerik.Web.UI.AjaxUpdatedControl()) As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            setting.AjaxControlID = ajaxControlID
            For Each updated As Telerik.Web.UI.AjaxUpdatedControl In updatedControls
                setting.UpdatedControls.Add(updated)
            Next
            Return setting
        End Function

        ''' <summary>
        ''' Builds the partial-postback map. The pin generation link and Timer1 redraw both
        ''' StatusLabel and the pin link; Timer2 and PinNo redraw only StatusLabel; each logon link
        ''' redraws StatusLabel and itself, inline.
        ''' </summary>
        Private Function BuildAjaxManager() As Telerik.Web.UI.RadAjaxManager
            Dim ajaxManager As New Telerik.Web.UI.RadAjaxManager()
            RadAjaxManager1 = ajaxManager
            ajaxManager.ApplyStyleSheetSkin(Me)
            ajaxManager.ID = "RadAjaxManager1"
            ' The timeout is set through the attribute accessor as a string, not through a typed
            ' property.
            CType(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")

            Dim settings As Telerik.Web.UI.AjaxSettingsCollection = ajaxManager.AjaxSettings
            settings.Add(BuildAjaxSetting("GeneratePinNoButton",
                BuildUpdatedControl("GeneratePinNoButton", False),
                BuildUpdatedControl("StatusLabel", False)))
            settings.Add(BuildAjaxSetting("Timer1",
                BuildUpdatedControl("StatusLabel", False),
                BuildUpdatedControl("GeneratePinNoButton", False)))
            settings.Add(BuildAjaxSetting("Timer2",
                BuildUpdatedControl("StatusLabel", False)))
            settings.Add(BuildAjaxSetting("LogonButton",
                BuildUpdatedControl("StatusLabel", False),
                BuildUpdatedControl("LogonButton", True)))
            settings.Add(BuildAjaxSetting("LogonButton2",
                BuildUpdatedControl("StatusLabel", False),
                BuildUpdatedControl("LogonButton2", True)))
            settings.Add(BuildAjaxSetting("PinNo",
                BuildUpdatedControl("StatusLabel", False)))
            Return ajaxManager
        End Function

        ''' <summary>
        ''' The dialog title label starts with no text.
        ''' </summary>
        Private Function BuildDialogTitleLabel() As Label
            Dim titleLabel As New Label()
            DialogTitleLabel = titleLabel
            titleLabel.ApplyStyleSheetSkin(Me)
            titleLabel.ID = "DialogTitleLabel"
            Return titleLabel
        End Function

        ''' <summary>
        ''' Logo with an absolute src, an empty alt and no border.
        ''' </summary>
        Private Function BuildLogo() As HtmlImage
            Dim logoImage As New HtmlImage()
            Logo = logoImage
            logoImage.ID = "Logo"
            logoImage.Src = "/images/logos/dialog_logo.png"
            logoImage.Alt = ""
            logoImage.Border = 0
            Return logoImage
        End Function

        ''' <summary>
        ''' UserID is a Metro-skinned search box, 222px wide, used as a plain text field: the search
        ''' button, loading icon, default item and autocomplete are all off. It still carries the
        ''' Enter key handler.
        ''' </summary>
        Private Function BuildUserID() As Telerik.Web.UI.RadSearchBox
            Dim searchBox As New Telerik.Web.UI.RadSearchBox()
            UserID = searchBox
            searchBox.ApplyStyleSheetSkin(Me)
            searchBox.ID = "UserID"
            searchBox.Skin = "Metro"
            searchBox.Width = New Unit(222, UnitType.Pixel)
            searchBox.DropDownSettings.Height = New Unit(300, UnitType.Pixel)
            searchBox.ShowSearchButton = False
            searchBox.SearchContext.ShowDefaultItem = False
            searchBox.ShowLoadingIcon = False
            searchBox.EnableAutoComplete = False
            CType(searchBox, IAttributeAccessor).SetAttribute("onkeydown", EnterKeyScript)
            Return searchBox
        End Function

        ''' <summary>
        ''' The ShowDomains div wraps the search box; the literals only add line breaks and
        ''' indentation to the output.
        ''' </summary>
        Private Function BuildShowDomains() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            ShowDomains = container
            container.ID = "ShowDomains"
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(56)))
            parser.AddParsedSubObject(BuildUserID())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(52)))
            Return container
        End Function

        ''' <summary>
        ''' Plain single-line text box that provides a second user name input, 220px wide, with the
        ''' same Enter key handler.
        ''' </summary>
        Private Function BuildUserID2() As TextBox
            Dim userBox As New TextBox()
            UserID2 = userBox
            userBox.ApplyStyleSheetSkin(Me)
            userBox.ID = "UserID2"
            userBox.Width = New Unit(220, UnitType.Pixel)
            userBox.TextMode = TextBoxMode.SingleLine
            CType(userBox, IAttributeAccessor).SetAttribute("onkeydown", EnterKeyScript)
            Return userBox
        End Function

        ''' <summary>
        ''' The HideDomains div holds UserID2; it is built the same way as ShowDomains and placed in
        ''' the same table cell.
        ''' </summary>
        Private Function BuildHideDomains() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            HideDomains = container
            container.ID = "HideDomains"
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(56)))
            parser.AddParsedSubObject(BuildUserID2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(52)))
            Return container
        End Function

        ''' <summary>
        ''' Builds a masked input for both Password and PinNo; the caller stores the result.
        ''' Autocomplete is turned off both through AutoCompleteType and through an explicit
        ''' autocomplete="off" attribute, and Enter triggers the logon link.
        ''' </summary>
        Private Function BuildSecretBox(id As String) As TextBox
            Dim secretBox As New TextBox()
            secretBox.ApplyStyleSheetSkin(Me)
            secretBox.ID = id
            secretBox.Width = New Unit(220, UnitType.Pixel)
            secretBox.TextMode = TextBoxMode.Password
            secretBox.AutoCompleteType = AutoCompleteType.Disabled
            CType(secretBox, IAttributeAccessor).SetAttribute("autocomplete", "off")
            CType(secretBox, IAttributeAccessor).SetAttribute("onkeydown", EnterKeyScript)
            Return secretBox
        End Function

        ''' <summary>
        ''' The visible logon link; its rendered href is what clickLogonButton follows when Enter is
        ''' pressed in an input box.
        ''' </summary>
        Private Function BuildLogonButton() As LinkButton
            Dim button As New LinkButton()
            LogonButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "LogonButton"
            button.CssClass = "stLink2"
            button.Text = "Logon"
            Return button
        End Function

        ''' <summary>
        ''' Number label for the row of boxes: a fixed digit, 12pt, 25x21 px; the fixed height keeps
        ''' the digit line the same height in every box.
        ''' </summary>
        Private Function BuildNumberLabel(id As String, text As String) As Label
            Dim numberLabel As New Label()
            numberLabel.ApplyStyleSheetSkin(Me)
            numberLabel.ID = id
            numberLabel.Text = text
            numberLabel.Font.Size = New FontUnit(New Unit(12, UnitType.Point))
            numberLabel.Width = New Unit(25, UnitType.Pixel)
            numberLabel.Height = New Unit(21, UnitType.Pixel)
            Return numberLabel
        End Function

        ''' <summary>
        ''' Letter label paired with a digit; it is bold, starts with empty text and has no fixed
        ''' height.
        ''' </summary>
        Private Function BuildLetterLabel(id As String) As Label
            Dim letterLabel As New Label()
            letterLabel.ApplyStyleSheetSkin(Me)
            letterLabel.ID = id
            letterLabel.Text = ""
            letterLabel.Font.Bold = True
            letterLabel.Font.Size = New FontUnit(New Unit(12, UnitType.Point))
            letterLabel.Width = New Unit(25, UnitType.Pixel)
            Return letterLabel
        End Function

        ''' <summary>
        ''' CausesValidation is False, so clicking posts back without running page validators; the
        ''' link text is a child literal rather than the Text property.
        ''' </summary>
        Private Function BuildGeneratePinNoButton() As LinkButton
            Dim button As New LinkButton()
            GeneratePinNoButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "GeneratePinNoButton"
            button.CssClass = "homeLink"
            button.CausesValidation = False
            button.ToolTip = "Generate an initial ScramblePad Pin number for your account."
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Generate initial pin number"))
            Return button
        End Function

        ''' <summary>
        ''' Fixed 15px height, so the space is reserved even while the label is empty; its text
        ''' changes through the ajax redraws and through the client updateStatus function.
        ''' </summary>
        Private Function BuildStatusLabel() As Label
            Dim status As New Label()
            StatusLabel = status
            status.ApplyStyleSheetSkin(Me)
            status.ID = "StatusLabel"
            status.Visible = True
            status.Text = ""
            status.Height = New Unit(15, UnitType.Pixel)
            Return status
        End Function

        ''' <summary>
        ''' Hidden with an inline display:none rather than Visible = False, so it still renders and
        ''' clickLogonButton2 can read its href; with Visible = False it would be missing from the
        ''' output and getElementById would return null.
        ''' </summary>
        Private Function BuildLogonButton2() As LinkButton
            Dim button As New LinkButton()
            LogonButton2 = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "LogonButton2"
            button.Text = "Logon"
            CType(button, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return button
        End Function

        ''' <summary>
        ''' Builds the form in rendered order: script manager, the two timers, the ajax manager,
        ''' then the centred dialog table with controls between literal markup fragments, and
        ''' finally the hidden second logon link.
        ''' </summary>
        Private Function BuildForm() As HtmlForm
            Dim pageForm As New HtmlForm()
            form1 = pageForm
            pageForm.ID = "form1"
            Dim parser As IParserAccessor = pageForm

            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(BuildScriptManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            ' BuildTimer is Shared and cannot set instance members, so the Timer1 and Timer2
            ' fields are assigned here.
            Timer1 = BuildTimer("Timer1")
            parser.AddParsedSubObject(Timer1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            Timer2 = BuildTimer("Timer2")
            parser.AddParsedSubObject(Timer2)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildAjaxManager())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                "    <div id=""centered"">",
                "        <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%; background-color: white; border-style: none;"">",
                "            <tr>",
                "                <td style=""vertical-align: top;"">",
                "                    <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%;"">",
                "                        <tr>",
                "                            <td class=""BaseColor"" style=""vertical-align: top; height: 30px; color: white; font-size: 14px; padding-top: 4px; padding-left: 8px;"">",
                Space(32))))
            parser.AddParsedSubObject(BuildDialogTitleLabel())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                Space(28) & "</td>",
                Space(24) & "</tr>",
                Space(21) & "</table>",
                "                    <div style=""float: left; padding: 10px 15px 10px 15px;"">",
                "                        <table cellspacing=""0"" cellpadding=""0"" style=""width: 100%;"">",
                "                            <tr>",
                "                                <td class=""titleHeader"">",
                "                                    <div style=""float: right;"" class=""title2"">",
                Space(40))))
            parser.AddParsedSubObject(BuildLogo())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "<br />",
                Space(40) & "ScramblePad Authentication",
                Space(36) & "</div>",
                Space(32) & "</td>",
                Space(28) & "</tr>",
                Space(28) & "<tr>",
                Space(32) & "<td valign=""top"" style=""height: 15px;"">",
                Space(36) & "<div class=""titleUnderline"" style=""width: 100%; margin-top: 20px;"">&nbsp;Login</div>",
                Space(36) & "<div style=""padding-top: 5px; padding-left: 0px;"">",
                Space(40) & "Please enter your user name, password the corresponding letters for your ScramblePad pin number.",
                Space(36) & "<br />",
                Space(40) & "<br />",
                Space(40) & "<table>",
                Space(44) & "<tr>",
                Space(48) & "<td style=""vertical-align: top; width: 135px;""><strong>Domain\user name</strong>&nbsp;:&nbsp;</td>",
                Space(48) & "<td style=""vertical-align: top;"">",
                Space(52))))
            ' Both user name containers go into the same cell; which one the user sees is not
            ' decided in this code.
            parser.AddParsedSubObject(BuildShowDomains())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(52)))
            parser.AddParsedSubObject(BuildHideDomains())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                Space(48) & "</td>",
                Space(48) & "<td>&nbsp;</td>",
                Space(44) & "</tr>",
                "",
                Space(44) & "<tr>",
                Space(48) & "<td style=""vertical-align: top; width: 135px;""><strong>Password</strong>&nbsp;:&nbsp;</td>",
                Space(48) & "<td style=""vertical-align: top;"">")))
            ' Password and PinNo come from the same builder and differ only in ID.
            Password = BuildSecretBox("Password")
            parser.AddParsedSubObject(Password)

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "</td>",
                Space(48) & "<td>&nbsp;</td>",
                Space(44) & "</tr>",
                Space(44) & "<tr>",
                Space(48) & "<td style=""vertical-align: top; width: 135px;""><strong>ScramblePad Pin</strong>&nbsp;:&nbsp; </td>",
                Space(48) & "<td style="""">",
                Space(52))))
            PinNo = BuildSecretBox("PinNo")
            parser.AddParsedSubObject(PinNo)

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "</td>",
                Space(48) & "<td>&nbsp;")))
            parser.AddParsedSubObject(BuildLogonButton())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "</td>",
                Space(44) & "</tr>",
                Space(40) & "</table>",
                Space(35),
                Space(40) & "<br />",
                Space(36) & "</div>",
                Space(32) & "</td>",
                Space(28) & "</tr>",
                Space(28) & "<tr>",
                Space(32) & "<td valign=""top"" style=""text-align: center;"">",
                Space(36) & "<div style=""padding-left: 60px !important;"">",
                Space(40) & "<div class=""box1"">",
                Space(44))))

            ' Ten digit/letter pairs, 0 through 9, each in its own floated box. The first nine use
            ' box1; the separator after Letter8 opens a box2 div, so pair 9 gets the full border
            ' that closes the row.
            Number0 = BuildNumberLabel("Number0", "0")
            parser.AddParsedSubObject(Number0)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter0 = BuildLetterLabel("Letter0")
            parser.AddParsedSubObject(Letter0)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number1 = BuildNumberLabel("Number1", "1")
            parser.AddParsedSubObject(Number1)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter1 = BuildLetterLabel("Letter1")
            parser.AddParsedSubObject(Letter1)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number2 = BuildNumberLabel("Number2", "2")
            parser.AddParsedSubObject(Number2)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter2 = BuildLetterLabel("Letter2")
            parser.AddParsedSubObject(Letter2)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number3 = BuildNumberLabel("Number3", "3")
            parser.AddParsedSubObject(Number3)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter3 = BuildLetterLabel("Letter3")
            parser.AddParsedSubObject(Letter3)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number4 = BuildNumberLabel("Number4", "4")
            parser.AddParsedSubObject(Number4)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter4 = BuildLetterLabel("Letter4")
            parser.AddParsedSubObject(Letter4)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number5 = BuildNumberLabel("Number5", "5")
            parser.AddParsedSubObject(Number5)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter5 = BuildLetterLabel("Letter5")
            parser.AddParsedSubObject(Letter5)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number6 = BuildNumberLabel("Number6", "6")
            parser.AddParsedSubObject(Number6)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter6 = BuildLetterLabel("Letter6")
            parser.AddParsedSubObject(Letter6)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number7 = BuildNumberLabel("Number7", "7")
            parser.AddParsedSubObject(Number7)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter7 = BuildLetterLabel("Letter7")
            parser.AddParsedSubObject(Letter7)
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box1")))

            Number8 = BuildNumberLabel("Number8", "8")
            parser.AddParsedSubObject(Number8)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter8 = BuildLetterLabel("Letter8")
            parser.AddParsedSubObject(Letter8)
            ' The only separator that opens box2, so it must stay the last one in the sequence.
            parser.AddParsedSubObject(New LiteralControl(BoxSeparator("box2")))

            Number9 = BuildNumberLabel("Number9", "9")
            parser.AddParsedSubObject(Number9)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(44)))
            Letter9 = BuildLetterLabel("Letter9")
            parser.AddParsedSubObject(Letter9)

            ' Closes the last box and the row, then opens the cell that holds the pin link and
            ' status label.
            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                Space(40) & "</div>",
                Space(36) & "</div>",
                Space(32) & "</td>",
                Space(28) & "</tr>",
                Space(28) & "<tr>",
                Space(32) & "<td valign=""top"" style=""text-align: center; padding-top: 5px;"">",
                Space(36))))
            ' The pin link and the status label share one centred cell, so a redraw of either by
            ' the ajax settings stays in that cell.
            parser.AddParsedSubObject(BuildGeneratePinNoButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & Space(36)))
            parser.AddParsedSubObject(BuildStatusLabel())

            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                Space(32) & "</td>",
                Space(28) & "</tr>",
                "",
                "",
                Space(24) & "</table>",
                Space(20) & "</div>",
                Space(16) & "</td>",
                Space(12) & "</tr>",
                Space(8) & "</table>",
                Space(8))))
            ' Placed after the dialog tables but inside #centered; it stays hidden because of its
            ' inline style.
            parser.AddParsedSubObject(BuildLogonButton2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf))
            Return pageForm
        End Function

        ''' <summary>
        ''' Encryption mode Always encrypts view state whether or not any control asks for it.
        ''' InitializeCulture runs before any control is created; the page then gets the doctype,
        ''' the html opening tag, the head, the body and the form, in that order.
        ''' </summary>
        Private Sub BuildControlTree(page As logins_scramblead_aspx)
            page.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(Lines(
                "",
                "",
                "<!DOCTYPE html>",
                "",
                "<html xmlns=""http://www.w3.org/1999/xhtml"">",
                "")))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body class=""BaseColor"">" & vbCrLf))
            parser.AddParsedSubObject(BuildForm())
            ' Closes body and html; nothing is added to the page after this.
            parser.AddParsedSubObject(New LiteralControl(Space(12) & vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        ''' <summary>
        ''' The base initialization runs first, then the control tree is built, then the shared
        ''' dependency list is attached. Setting ValidateRequestMode to Disabled turns off ASP.NET
        ''' request validation for this page and for any control that inherits the setting.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            ValidateRequestMode = System.Web.UI.ValidateRequestMode.Disabled
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed number that identifies this page type to the framework; changing it changes
            ' how the framework recognises the type.
            Return -1092417989
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page's processing pipeline.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
