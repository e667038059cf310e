<%@ Page AutoEventWireup="false" CodeBehind="WebForm1.aspx.vb" Inherits="WebDialogs_Example_VB_Application.WebForm1" %>
<%@ Register TagPrefix="cc1" Namespace="PririRo.WebDialogs" Assembly="PririRo.WebDialogs" %>
<!DOCTYPE html>
<html>
<head>
	<title>WebDialogs Example</title>
</head>
<body>
	<form id="Form1" method="post" runat="server">
		<h1><asp:Label id="Label1" runat="server">WebDialogs Example (Visual Basic)</asp:Label></h1>
		<h2><asp:Label id="Label3" runat="server">Dialogs set at design time</asp:Label></h2>
		<p><asp:Button id="MessageDialog_DesignTime_DisplayOnly" runat="server" Text="Message dialog: display only" /></p>
		<p><asp:Button id="MessageDialog_DesignTime_CatchResponse1" runat="server" Text="Message dialog: ask Yes or No, catch the response" /></p>
		<p><asp:Button id="MessageDialog_DesignTime_CatchResponse2" runat="server" Text="Message dialog: ask Retry or Cancel, catch the response" /></p>
		<p><asp:Button id="InputDialog_DesignTime" runat="server" Text="Input dialog: ask for a name" /></p>
		<p><asp:Button id="DropDownDialog_DesignTime_CatchResponse" runat="server" Text="Drop-down dialog: pick a colour, catch the response" /></p>
		<p><asp:Button id="ListBoxDialog_DesignTime_CatchResponseSingle" runat="server" Text="List box dialog: pick one state, catch the response" /></p>
		<p><asp:Button id="ListBoxDialog_DesignTime_CatchResponseMultiple" runat="server" Text="List box dialog: pick several states, catch the response" /></p>
		<p><asp:Button id="CustomDialog_CatchResponse" runat="server" Text="Custom dialog: fill in a form, catch the response" /></p>
		<cc1:MessageDialog id="MessageDialog1" runat="server" Message="Your changes have been saved." Icon="Info" />
		<cc1:InputDialog id="InputDialog1" runat="server" Message="What is your name?" DefaultInput="John Smith" />
		<cc1:DropDownDialog id="DropDownDialog1" runat="server" Message="Which colour do you like best?" Items="Red;Green;Blue" />
		<cc1:ListBoxDialog id="ListBoxDialog1" runat="server" Message="Which state do you live in?" Code="4000"
			Items="Alabama;Alaska;Arizona;California;Colorado;Florida;Georgia;New York;Ohio;Texas;Utah;Washington" />
		<cc1:CustomDialog id="CustomDialog1" runat="server" HTMLPage="CustomDialogPage.htm" Height="190px" Width="320px" />
	</form>
</body>
</html>
