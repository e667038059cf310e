/*
 * Renders a server control that opens a fixed-size message dialog page in a separate window and
 * reports which button was pressed. GetWebDialogOpenScript builds the page URL with the message,
 * icon, button layout and code as query parameters. It takes the window features from GetFeatures
 * and hands both to the base class to produce the opening script. When a postback targets the
 * control, the argument is parsed into MessageDialogEventArgs and raised through DialogClosed.
 */
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Collections.Specialized;
using System.Text;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

namespace PririRo.WebDialogs
{	
	// define our dialog icons
  public enum DialogIcon
  {
    /// <summary>
    /// Numbering starts at 1, but the URL carries the name, such as "Confirm", not the number.
    /// </summary>
    Alert = 1,
    Info = 2,
    Confirm = 3,
    Error = 4
  }

	public enum MessageButtonConfig
	{
		/// <summary>
		/// Values run 0 to 4 in declared order; the URL also carries these by name.
		/// </summary>
		OK,OKCancel,RetryCancel,YesNo,YesNoCancel
	}

	public delegate void MessageDialogEventHandler(object sender, MessageDialogEventArgs e);

	/// <summary>
	/// Summary description for MessageDialog
	/// </summary>
	public class MessageDialog: WebDialogStandardBase, IPostBackEventHandler
	{
		
		#region private properties

		// define our html page that will be served up when this object runs
		[Bindable(false)]
		[Category("WebDialog"), Description("Gets the HTML displayed in the dialog window for this class."),
		Editor(typeof(UrlEditor), typeof(UITypeEditor))]
		private string HTMLPage
		{
			get
			{
				return "WebDialogMessagePage.htm";
			}
		}
		#endregion
		
		#region public properties
		[Description("Determines the icon displayed in the dialog's upper left corner."), Category("WebDialog"), Bindable(false)]
		public virtual DialogIcon Icon
		{
			get
			{
				// ViewState keeps the choice across postbacks; with nothing stored the icon
				// defaults to Alert.
				object icon = ViewState["Icon"];
				return (icon == null) ? DialogIcon.Alert : (DialogIcon) icon;
			}
			set
			{
				ViewState["Icon"] = value;
			}
		}
		
		
		[Description("Gets or sets the dialog's message button configuration."), Category("WebDialog"), Bindable(false)]
		public virtual MessageButtonConfig Buttons
		{
			get
			{
				// Defaults to a single OK button when nothing is stored in ViewState.
				object buttons = ViewState["Buttons"];
				return (buttons == null) ? MessageButtonConfig.OK : (MessageButtonConfig) buttons;
			}
			set
			{
				ViewState["Buttons"] = value;
			}
		}
		#endregion
		
		#region abstract classes
		protected override string GetWebDialogOpenScript()
		{
      StringBuilder stringBuilder = new StringBuilder();
			// For Icon Confirm and Buttons YesNo the text grows to
			// "...?message=...&icon=Confirm&buttons=YesNo&code=...", since enum ToString yields
			// names.
			stringBuilder.Append(this.ResolveUrl(HTMLPage));
			stringBuilder.Append("?message=");
			string message = HttpUtility.UrlEncode(this.Message);
			// Any apostrophe still present after URL encoding is written as %27, so the message
			// part of the query carries none.
			message = message.Replace("'", "%27");
			stringBuilder.Append(message);
			stringBuilder.Append("&icon=");
			stringBuilder.Append(this.Icon.ToString());
			stringBuilder.Append("&buttons=");
			stringBuilder.Append(this.Buttons.ToString());
			stringBuilder.Append("&code=");
			stringBuilder.Append(this.Code.ToString());
			stringBuilder.Append("&codevisibility=");
			stringBuilder.Append(this.CodeVisibility);

			string url = this.ResolveUrl(stringBuilder.ToString());
			
			// Get webdialog features
			NameValueCollection features = GetFeatures(Message);
			
			return base.GetWebDialogOpenScript( url , features );
		}

		/// <summary>
		/// The message argument is not read: every message opens at 303 by 132 pixels, centred,
		/// with no help button, scrolling, resizing or status bar.
		/// </summary>
		protected override NameValueCollection GetFeatures( string pMessage )
		{
			NameValueCollection features = new NameValueCollection();
			features["dialogHeight"] = "132px";
			features["dialogWidth"] = "303px";
			features["center"]       = "yes";
			features["help"]         = "no";
			features["resizable"]    = "no";
			features["scroll"]		= "no";
			features["status"]       = "no";

			return features;
		}
		#endregion
		
		#region events
    public event MessageDialogEventHandler DialogClosed;

    protected virtual void OnDialogClosed(MessageDialogEventArgs e)
    {
      // With no subscribers the closing postback is simply dropped.
      if (DialogClosed != null)
      {
        DialogClosed(this, e);
      }
    }

    /// <summary>
    /// ASP.NET calls this when a postback names this control; an empty argument gives Button "" and
    /// Code 0.
    /// </summary>
    void IPostBackEventHandler.RaisePostBackEvent(string pEventArgument)
    {
      // raise a post back event for any event subscribers
      this.OnDialogClosed(new MessageDialogEventArgs(pEventArgument));
    }
		
		#endregion
	}
}
