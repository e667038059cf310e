using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Text;

namespace PririRo.WebDialogs
{
	/// <summary>
	/// This dialog asks the user to pick an entry from a drop-down list filled from Items.
	/// </summary>
	public class DropDownDialog : WebDialogStandardBase, IPostBackEventHandler 
	{
		#region Dialog Specific Properties
		/// <summary>
		/// Property that is used to obtain the dialog's HTML Page
		/// </summary>
		[Category("WebDialog"), Description("Gets the HTML displayed in the dialog window for this class.")]
		[Bindable(false), Editor(typeof(System.Web.UI.Design.UrlEditor), typeof(System.Drawing.Design.UITypeEditor))]
		private string HTMLPage
		{
			get
			{
				// This is a relative path that ResolveUrl resolves against the control's template
				// directory, so the page file must sit there.
				return "WebDialogDropDownPage.htm";
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's items.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the dialog's dropdown list items.")]
		[Bindable(false), Editor(typeof(ListItemCollectionEditor), typeof(UITypeEditor))]
		public virtual string Items
		{
			get
			{
				// Items is stored as one string, the form the designer's list editor reads and
				// writes.
				object VarItems = this.ViewState["Items"];
				if (VarItems != null)
					return (string)VarItems;
				return "";
			}
			set
			{
				this.ViewState["Items"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's icon image.
		/// </summary>
		[Category("WebDialog"), Description("Determines the icon displayed in the dialog's upper left corner.")]
		[Bindable(false)]
		public virtual DialogIcon Icon
		{
			get
			{
				object VarIcon = this.ViewState["Icon"];
				if (VarIcon != null)
					return (DialogIcon)VarIcon;
				return DialogIcon.Confirm;
			}
			set
			{
				this.ViewState["Icon"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's button configuation.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the dialog's button configuration.")]
		[Bindable(false)]
		public virtual DropDownButtonConfig Buttons
		{
			get
			{
				object VarButtons = this.ViewState["Buttons"];
				if (VarButtons != null)
					return (DropDownButtonConfig)VarButtons;
				return DropDownButtonConfig.OKCancel;
			}
			set
			{
				this.ViewState["Buttons"] = value;
			}
		}

		#endregion

		#region General Support Methods
		/// <summary>
		/// Generates the client-side HTML needed to open the web dialog
		/// </summary>
		/// <returns>A string containing JavaScript to open a specific web dialog</returns>
		protected override string GetWebDialogOpenScript()
		{
			// Create URL
			StringBuilder MessageBoxURL = new StringBuilder();
			MessageBoxURL.Append(ResolveUrl(this.HTMLPage));	
			MessageBoxURL.Append("?message=");
			// UrlEncode turns spaces into "+" and reserved characters into lowercase %xx, but
			// leaves apostrophes as they are. The next line turns them into %27 so the URL holds
			// no single quote.
			String TempMessage = HttpUtility.UrlEncode(this.Message);
			TempMessage = TempMessage.Replace("'", "%27");
			MessageBoxURL.Append(TempMessage);						
			MessageBoxURL.Append("&icon=");
			// Enum values go out by member name, e.g. "&buttons=OKCancel", so renaming a member
			// changes the query value.
			MessageBoxURL.Append(this.Icon.ToString());		
			MessageBoxURL.Append("&buttons=");
			MessageBoxURL.Append(this.Buttons.ToString());
			MessageBoxURL.Append("&code=");
			MessageBoxURL.Append(this.Code.ToString());		
			MessageBoxURL.Append("&codevisibility=");
			MessageBoxURL.Append(this.CodeVisibility.ToString());		
			MessageBoxURL.Append("&items=");
			// The items string is encoded as the message is, and stays the last parameter.
			MessageBoxURL.Append(HttpUtility.UrlEncode(this.Items).Replace("'", "%27"));			
			String TempMessageBoxURL = ResolveUrl(MessageBoxURL.ToString());

			NameValueCollection DialogFeatures = GetFeatures(this.Message);
			return base.GetWebDialogOpenScript(TempMessageBoxURL, DialogFeatures);
		}

		/// <summary>
		/// Builds the window features used to display the web dialog
		/// </summary>
		/// <returns>A collection of dialog window features</returns>
		protected override NameValueCollection GetFeatures(String pMessage)
		{			
			NameValueCollection Features = new NameValueCollection();
			// The window size is fixed. pMessage is not used, so message length does not change
			// the size.
			Features["dialogHeight"] = "132px";
			Features["dialogWidth"] = "303px";
			Features["center"] = "yes";
			Features["help"] = "no"; 
			Features["resizable"] = "no";
			Features["scroll"] = "no";
			Features["status"] = "0";
			return Features;
		}
		#endregion	

		#region Event Handling

		/// <summary>
		/// Called when the containing web Page has called PostBack and the 
		/// web dialog event was found to have been raised
		/// </summary>
		private DropDownDialogEventHandler DialogClosedEvent;

		/// <summary>
		/// Gets or sets the method that will handle the DialogClosed event raised by 
		/// the web dialog instance
		/// </summary>
		public event DropDownDialogEventHandler DialogClosed
		{
			add {DialogClosedEvent += value;}
			remove {DialogClosedEvent -= value;}
		}
		/// <summary>
		/// Raises the DialogClosedEvent event
		/// </summary>
		/// <remarks>Override this method if you wish to perform specific actions in response 
		/// to the web dialog closing event</remarks>
		protected virtual void OnDialogClosed(DropDownDialogEventArgs e)
		{
			if (DialogClosedEvent != null)
				DialogClosedEvent (this, e);
		}

		/// <summary>
		/// Implements the IPostBackEventHandler to handle possible web dialog
		/// events
		/// </summary>
		/// <param name="pEventArgument">String sent to server from IE call to __doPostBack()</param>
		void IPostBackEventHandler.RaisePostBackEvent(string pEventArgument)
		{
			// The raw postback argument goes to the event arguments unparsed.
			OnDialogClosed(new DropDownDialogEventArgs(pEventArgument));
		}

		#endregion

	}
}
