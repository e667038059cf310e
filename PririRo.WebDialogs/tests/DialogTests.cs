/*
 * Tests each web dialog without running its licence check. A dialog is made through Unlicensed and
 * placed in a page, then opened with a numeric code, and the script the page renders is searched
 * for the expected open call. The same dialog then gets a response string as a browser postback
 * would send it, and the test reads back what its DialogClosed handler received. The last two
 * tests check what PreRender registers, and that dialogs opened together in one page all keep
 * their open calls.
 */
using System.ComponentModel;
using System.Web.UI;
using Xunit;

namespace PririRo.WebDialogs.Tests
{
	public class DialogTests
	{
		/// <summary>
		/// Non-public ClientScriptManager writer for startup scripts, where both the open calls and
		/// the init call appear.
		/// </summary>
		const string Startup = "WriteStartupScriptBlocks";

		/// <summary>
		/// Goes through the postback interface, so the dialog parses the string as it would on a
		/// real round trip.
		/// </summary>
		static void Answer(Control dialog, string response)
		{
			((IPostBackEventHandler)dialog).RaisePostBackEvent(response);
		}

		[Fact]
		public void ConstructingADialogThrowsTheLicenceException()
		{
			// No licence is ever granted, so the constructor throws; every other test builds its
			// dialog without running it.
			Assert.Throws<LicenseException>(() => new MessageDialog());
		}

		[Fact]
		public void MessageDialogOpensItsPageAndRaisesTheParsedAnswer()
		{
			MessageDialog dialog = Unlicensed.InPage<MessageDialog>("MessageDialog1");
			dialog.Message = "Save Bob's file?";
			dialog.Icon = DialogIcon.Confirm;
			dialog.Buttons = MessageButtonConfig.YesNo;
			dialog.Open(1001);
			Assert.Contains("WebDialog_Open('WebDialogMessagePage.htm?message=Save+Bob%27s+file%3f\\u0026icon=Confirm"
				+ "\\u0026buttons=YesNo\\u0026code=1001\\u0026codevisibility=visible', 'MessageDialog1', "
				+ "'dialogHeight:132px;dialogWidth:303px;center:yes;help:no;resizable:no;scroll:no;status:no')",
				Unlicensed.Rendered(dialog, Startup));

			MessageDialogEventArgs closed = null;
			dialog.DialogClosed += (sender, e) => closed = e;
			// Splitting at '~' gives Code 1001 and Button "Yes".
			Answer(dialog, "1001~Yes");
			Assert.Equal(1001, closed.Code);
			Assert.Equal("Yes", closed.Button);
		}

		[Fact]
		public void InputDialogOpensItsPageAndRaisesTheParsedAnswer()
		{
			InputDialog dialog = Unlicensed.InPage<InputDialog>("InputDialog1");
			dialog.Message = "Your name?";
			dialog.DefaultInput = "Jones & Sons";
			dialog.CodeVisibility = CodeVisible.hidden;
			dialog.Open(7);
			// Icon Confirm and buttons OKCancel appear though neither was set, and the '&' in the
			// default input is encoded as %26 so it cannot end the parameter.
			Assert.Contains("WebDialogInputPage.htm?message=Your+name%3f\\u0026icon=Confirm\\u0026buttons=OKCancel"
				+ "\\u0026code=7\\u0026codevisibility=hidden\\u0026defaultinput=Jones+%26+Sons'", Unlicensed.Rendered(dialog, Startup));

			InputDialogEventArgs closed = null;
			dialog.DialogClosed += (sender, e) => closed = e;
			Answer(dialog, "7~OK~Smith");
			// The code is boxed as short because Code is an Int16; a boxed int 7 would not equal
			// it.
			Assert.Equal(new object[] { (short)7, "OK", "Smith" }, new object[] { closed.Code, closed.Button, closed.InputValue });
		}

		[Fact]
		public void DropDownDialogOpensItsPageAndRaisesTheParsedAnswer()
		{
			DropDownDialog dialog = Unlicensed.InPage<DropDownDialog>("DropDownDialog1");
			dialog.Items = "Ohio;New York";
			dialog.Open(3);
			// An unset message gives an empty message parameter, and the item separator ';' is
			// encoded as %3b.
			Assert.Contains("WebDialogDropDownPage.htm?message=\\u0026icon=Confirm\\u0026buttons=OKCancel\\u0026code=3"
				+ "\\u0026codevisibility=visible\\u0026items=Ohio%3bNew+York'", Unlicensed.Rendered(dialog, Startup));

			DropDownDialogEventArgs closed = null;
			dialog.DialogClosed += (sender, e) => closed = e;
			Answer(dialog, "3~Cancel~Ohio");
			Assert.Equal(new object[] { (short)3, "Cancel", "Ohio" }, new object[] { closed.Code, closed.Button, closed.DropDownValue });
		}

		[Fact]
		public void ListBoxDialogOpensItsPageAndRaisesTheParsedAnswer()
		{
			ListBoxDialog dialog = Unlicensed.InPage<ListBoxDialog>("ListBoxDialog1");
			dialog.Items = "Ohio;Utah";
			dialog.SelectType = ListBoxSelectType.Multiple;
			dialog.Open(4001);
			Assert.Contains("WebDialogListBoxPage.htm?message=\\u0026icon=Confirm\\u0026buttons=OKCancel\\u0026code=4001"
				+ "\\u0026codevisibility=visible\\u0026selecttype=Multiple\\u0026items=Ohio%3bUtah', 'ListBoxDialog1', "
				+ "'dialogHeight:249px;", Unlicensed.Rendered(dialog, Startup));

			ListBoxDialogEventArgs closed = null;
			dialog.DialogClosed += (sender, e) => closed = e;
			// The third part splits at each backtick into the selected values.
			Answer(dialog, "4001~OK~Ohio`Utah");
			Assert.Equal(new[] { "Ohio", "Utah" }, closed.ListBoxValues);
			// A response with no third part replaces the handler's arguments and leaves
			// ListBoxValues null.
			Answer(dialog, "4000~Cancel");
			Assert.Equal(new object[] { (short)4000, "Cancel", null }, new object[] { closed.Code, closed.Button, closed.ListBoxValues });
		}

		[Fact]
		public void CustomDialogOpensItsPageAndPassesTheAnswerThrough()
		{
			CustomDialog dialog = Unlicensed.InPage<CustomDialog>("CustomDialog1");
			dialog.HTMLPage = "CustomDialogPage.htm";
			dialog.URLparameters = "?id=5";
			dialog.Height = "180px";
			dialog.Width = "320px";
			dialog.Open(2);
			// URLparameters is appended to the page as given, and the Height and Width strings go
			// straight into the window features.
			Assert.Contains("WebDialog_Open('CustomDialogPage.htm?id=5', 'CustomDialog1', 'dialogHeight:180px;dialogWidth:320px;",
				Unlicensed.Rendered(dialog, Startup));

			CustomDialogEventArgs closed = null;
			dialog.DialogClosed += (sender, e) => closed = e;
			// The response reaches the handler unchanged, with its '~' and quotes.
			Answer(dialog, "Smith~42~It's \"so\"");
			Assert.Equal("Smith~42~It's \"so\"", closed.Response);
		}

		[Fact]
		public void PreRenderRegistersTheScriptTheDialogEntryAndTheInitCall()
		{
			MessageDialog dialog = Unlicensed.InPage<MessageDialog>("MessageDialog1");
			// OnPreRender is protected, so it is invoked through reflection.
			Unlicensed.PreRender(dialog);
			Assert.Contains("function WebDialog_Close(answer)", Unlicensed.Rendered(dialog, "WriteClientScriptBlocks"));
			// The array entry pairs the dialog id with a postback call whose argument is a
			// placeholder token.
			Assert.Contains("'MessageDialog1', \"__doPostBack('MessageDialog1','@WebDialogResponse@')\"",
				Unlicensed.Rendered(dialog, "WriteArrayDeclares"));
			Assert.Contains("WebDialog_Init();", Unlicensed.Rendered(dialog, Startup));
		}

		[Fact]
		public void DialogsOpenedBeforePreRenderAllOpenAndTheInitCallStays()
		{
			MessageDialog dialog = Unlicensed.InPage<MessageDialog>("MessageDialog1");
			InputDialog other = Unlicensed.Dialog<InputDialog>();
			other.ID = "InputDialog1";
			dialog.Page.Controls.Add(other);
			dialog.Open();
			other.Open(7);
			// Both dialogs open before either prerenders, yet the startup output must still hold
			// both open calls and the init call.
			Unlicensed.PreRender(dialog);
			Unlicensed.PreRender(other);
			string rendered = Unlicensed.Rendered(dialog, Startup);
			Assert.Contains("', 'MessageDialog1', '", rendered);
			Assert.Contains("', 'InputDialog1', '", rendered);
			Assert.Contains("WebDialog_Init();", rendered);
		}
	}
}
