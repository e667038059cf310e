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
	/// This dialog asks the user to pick from a list box, allowing single or multiple selection
	/// according to SelectType.
	/// </summary>
	public class ListBoxDialog : WebDialogStandardBase, IPostBackEventHandler 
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
				return "WebDialogListBoxPage.htm";
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's items.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the dialog's listbox list items.")]
		[Bindable(false), Editor(typeof(ListItemCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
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
		/// Property that is used to obtain the dialog's listbox list type, single| multi.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets whether the dialog's listbox is single or multi-select.")]
		[Bindable(false)]
		public virtual ListBoxSelectType SelectType
		{
			get
			{
				// SelectType defaults to Single when unset.
				object VarSelectType = this.ViewState["SelectType"];
				if (VarSelectType != null)
					return (ListBoxSelectType)VarSelectType;
				return ListBoxSelectType.Single;
			}
			set
			{
				this.ViewState["SelectType"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's button configuation.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the dialog's button configuration.")]
		[Bindable(false)]
		public virtual ListBoxButtonConfig Buttons
		{
			get
			{
				object VarButtons = this.ViewState["Buttons"];
				if (VarButtons != null)
					return (ListBoxButtonConfig)VarButtons;
				return ListBoxButtonConfig.OKCancel;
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
			// UrlEncode turns spaces into "+" and reserved characters into %xx, but leaves
			// apostrophes as they are. The next line turns them into %27 so the URL holds no
			// single quote.
			String TempMessage = HttpUtility.UrlEncode(this.Message);
			TempMessage = TempMessage.Replace("'", "%27");
			MessageBoxURL.Append(TempMessage);						
			MessageBoxURL.Append("&icon=");
			MessageBoxURL.Append(this.Icon.ToString());		
			MessageBoxURL.Append("&buttons=");
			MessageBoxURL.Append(this.Buttons.ToString());
			MessageBoxURL.Append("&code=");
			MessageBoxURL.Append(this.Code.ToString());
			MessageBoxURL.Append("&codevisibility=");
			MessageBoxURL.Append(this.CodeVisibility.ToString());
			MessageBoxURL.Append("&selecttype=");
			// SelectType goes out by member name, e.g. "&selecttype=Single". It comes before
			// items, which stay last.
			MessageBoxURL.Append(this.SelectType.ToString());	
			MessageBoxURL.Append("&items=");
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
			// This window is taller than the input and drop-down dialogs (249px against 132px) to
			// fit the list. The width matches at 303px.
			Features["dialogHeight"] = "249px";
			Features["dialogWidth"] = "303px";
			Features["center"] = "yes";
			Features["help"] = "no"; 
			Features["resizable"] = "no";
			Features["scroll"] = "no";
			Features["status"] = "no";
			return Features;
		}
		#endregion	

		#region Event Handling

		/// <summary>
		/// Called when the containing web Page has called PostBack and the 
		/// web dialog event was found to have been raised
		/// </summary>
		private ListBoxDialogEventHandler DialogClosedEvent;

		/// <summary>
		/// Gets or sets the method that will handle the DialogClosed event raised by 
		/// the web dialog instance
		/// </summary>
		public event ListBoxDialogEventHandler DialogClosed
		{
			add {DialogClosedEvent += value;}
			remove {DialogClosedEvent -= value;}
		}
		/// <summary>
		/// Raises the DialogClosedEvent event
		/// </summary>
		/// <remarks>Override this method if you wish to perform specific actions in response 
		/// to the web dialog closing event</remarks>
		protected virtual void OnDialogClosed(ListBoxDialogEventArgs e)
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
			OnDialogClosed(new ListBoxDialogEventArgs(pEventArgument));
		}

		#endregion

	}
}
