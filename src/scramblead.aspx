<%@ Page Language="vb" AutoEventWireup="false" validateRequest="false" CodeFile="scramblead.aspx.vb" Inherits="logins_scramblead" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link rel="shortcut icon" type="image/x-icon" href="~/images/favicon.ico" />
    <link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/App_JScript/jquery-1.9.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8136.min.js"></script>
    <title></title>
    <asp:Literal ID="litHead" runat="server" />
<style type="text/css">
    html, body, form
    {
        height: 100%;
        margin: 0;
        padding: 0;
        overflow: hidden;
    }
    
    #centered
    {
        width: 500px;
        position: absolute;
        top: 50%;
        left: 50%;
        background-color: #cdcdcd;
        padding: 1px;
        margin: -200px auto auto -250px; /* text-align: center; */
    }

    .titleHeader {
        text-align: right; 
        vertical-align: top; 
        width: 470px; /* needs to be 30px less than the #centered width above so it displays right aligned, cross browser*/
    }
    .box1
    {
        text-align: center;
        position: relative;
        font-size: 12px;
        color: #545454;
        width: 25px;
        padding: 5px !important;
        float: left;
        text-align: center;
        border-left: 1px solid #637e8c;
        border-top: 1px solid #637e8c;
        border-bottom: 1px solid #637e8c;
        border-right: 0px;
    }
    
    .box2
    {
        position: relative;
        font-size: 12px;
        color: #545454;
        width: 25px;
        padding: 5px !important;
        float: left;
        text-align: center;
        border: 1px solid #637e8c;
    }
</style>
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<script type="text/javascript">
    function clickLogonButton() {
        window.location.href = document.getElementById('LogonButton').href;
    }

    function clickLogonButton2() {
        updateStatus('Status: Checking credentials.....');
        window.location.href = document.getElementById('LogonButton2').href;
    }

    function updateStatus(strStatus) {
        document.getElementById("StatusLabel").innerHTML = strStatus;
        return true;
    }
  </script>
</telerik:RadCodeBlock>
</head>
<body class="BaseColor">
<form id="form1" runat="server">
<telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
<asp:Timer ID="Timer1" runat="server" Interval="1000" Enabled="false" />
<asp:Timer ID="Timer2" runat="server" Interval="1000" Enabled="false" />
    <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" ApplyStyleSheetSkin="true" AsyncPostBackTimeout="3600">
    <AjaxSettings>
        <telerik:AjaxSetting AjaxControlID="GeneratePinNoButton">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="GeneratePinNoButton" />
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
            </UpdatedControls>
        </telerik:AjaxSetting>
        <telerik:AjaxSetting AjaxControlID="Timer1">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
                <telerik:AjaxUpdatedControl ControlID="GeneratePinNoButton" />
            </UpdatedControls>
        </telerik:AjaxSetting>
        <telerik:AjaxSetting AjaxControlID="Timer2">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
            </UpdatedControls>
        </telerik:AjaxSetting>
        <telerik:AjaxSetting AjaxControlID="LogonButton">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
                <telerik:AjaxUpdatedControl ControlID="LogonButton" UpdatePanelRenderMode="Inline" />
            </UpdatedControls>
        </telerik:AjaxSetting>
        <telerik:AjaxSetting AjaxControlID="LogonButton2">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
                <telerik:AjaxUpdatedControl ControlID="LogonButton2" UpdatePanelRenderMode="Inline"  />
            </UpdatedControls>
        </telerik:AjaxSetting>
        <telerik:AjaxSetting AjaxControlID="PinNo">
            <UpdatedControls>
                <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
            </UpdatedControls>
        </telerik:AjaxSetting>
    </AjaxSettings>
</telerik:RadAjaxManager>
    <div id="centered">
        <table cellspacing="0" cellpadding="0" style="width: 100%; background-color: white; border-style: none;">
            <tr>
                <td style="vertical-align: top;">
                    <table cellspacing="0" cellpadding="0" style="width: 100%;">
                        <tr>
                            <td class="BaseColor" style="vertical-align: top; height: 30px; color: white; font-size: 14px; padding-top: 4px; padding-left: 8px;">
                                <asp:Label runat="server" ApplyStyleSheetSkin="true" ID="DialogTitleLabel"></asp:Label>
                            </td>
                        </tr>
                     </table>
                    <div style="float: left; padding: 10px 15px 10px 15px;">
                        <table cellspacing="0" cellpadding="0" style="width: 100%;">
                            <tr>
                                <td class="titleHeader">
                                    <div style="float: right;" class="title2">
                                        <img alt="" src="/images/logos/dialog_logo.png" id="Logo" runat="server" border="0" /><br />
                                        ScramblePad Authentication
                                    </div>
                                </td>
                            </tr>
                            <tr>
                                <td valign="top" style="height: 15px;">
                                    <div class="titleUnderline" style="width: 100%; margin-top: 20px;">&nbsp;Login</div>
                                    <div style="padding-top: 5px; padding-left: 0px;">
                                        Please enter your user name, password the corresponding letters for your ScramblePad pin number.
                                    <br />
                                        <br />
                                        <table>
                                            <tr>
                                                <td style="vertical-align: top; width: 135px;"><strong>Domain\user name</strong>&nbsp;:&nbsp;</td>
                                                <td style="vertical-align: top;">
                                                    <div id="ShowDomains" runat="server">
                                                        <telerik:RadSearchBox  ApplyStyleSheetSkin="true" ID="UserID" runat="server" Skin="Metro" Width="222px" DropDownSettings-Height="300px" ShowSearchButton="False" ShowLoadingIcon="False" EnableAutoComplete="False"  onkeydown="if (event.keyCode == 13) { clickLogonButton(); return false; }">
                                                            <SearchContext ShowDefaultItem="False">
                                                            </SearchContext>
                                                        </telerik:RadSearchBox>
                                                    </div>
                                                    <div id="HideDomains" runat="server">
                                                        <asp:TextBox   ApplyStyleSheetSkin="true" ID="UserID2" runat="server" Width="220px" TextMode="SingleLine" onkeydown="if (event.keyCode == 13) { clickLogonButton(); return false; }"></asp:TextBox>
                                                    </div>
                                                </td>
                                                <td>&nbsp;</td>
                                            </tr>

                                            <tr>
                                                <td style="vertical-align: top; width: 135px;"><strong>Password</strong>&nbsp;:&nbsp;</td>
                                                <td style="vertical-align: top;"><asp:TextBox  ApplyStyleSheetSkin="true" ID="Password" runat="server" Width="220px" TextMode="Password"
                                                         autocomplete="off" AutoCompleteType="Disabled" onkeydown="if (event.keyCode == 13) { clickLogonButton(); return false; }"></asp:TextBox></td>
                                                <td>&nbsp;</td>
                                            </tr>
                                            <tr>
                                                <td style="vertical-align: top; width: 135px;"><strong>ScramblePad Pin</strong>&nbsp;:&nbsp; </td>
                                                <td style="">
                                                    <asp:TextBox   ApplyStyleSheetSkin="true" ID="PinNo" runat="server" Width="220px" TextMode="Password"
                                                         autocomplete="off" AutoCompleteType="Disabled" onkeydown="if (event.keyCode == 13) { clickLogonButton(); return false; }"></asp:TextBox></td>
                                                <td>&nbsp;<asp:LinkButton  ApplyStyleSheetSkin="true" ID="LogonButton" runat="server" CssClass="stLink2" Text="Logon"></asp:LinkButton></td>
                                            </tr>
                                        </table>
                                   
                                        <br />
                                    </div>
                                </td>
                            </tr>
                            <tr>
                                <td valign="top" style="text-align: center;">
                                    <div style="padding-left: 60px !important;">
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number0" runat="server" Text="0" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter0" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number1" runat="server" Text="1" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter1" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number2" runat="server" Text="2" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter2" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number3" runat="server" Text="3" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter3" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number4" runat="server" Text="4" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter4" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number5" runat="server" Text="5" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter5" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number6" runat="server" Text="6" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter6" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number7" runat="server" Text="7" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter7" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box1">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number8" runat="server" Text="8" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter8" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                        <div class="box2">
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Number9" runat="server" Text="9" Font-Size="12pt" Width="25" Height="21"></asp:Label>
                                            <asp:Label  ApplyStyleSheetSkin="true" ID="Letter9" runat="server" Text="" Font-Bold="true" Font-Size="12pt" Width="25"></asp:Label>
                                        </div>
                                    </div>
                                </td>
                            </tr>
                            <tr>
                                <td valign="top" style="text-align: center; padding-top: 5px;">
                                    <asp:LinkButton  ApplyStyleSheetSkin="true" ID="GeneratePinNoButton" runat="server" CssClass="homeLink" CausesValidation="False" ToolTip="Generate an initial ScramblePad Pin number for your account.">Generate initial pin number</asp:LinkButton>
                                    <asp:Label  ApplyStyleSheetSkin="true" ID="StatusLabel" runat="server" Visible="true" Text="" Height="15"></asp:Label>
                                </td>
                            </tr>


                        </table>
                    </div>
                </td>
            </tr>
        </table>
        <asp:LinkButton  ApplyStyleSheetSkin="true" ID="LogonButton2" runat="server" style="display: none;"  Text="Logon"></asp:LinkButton>
    </div>
</form>            
</body>
</html>
