using System;
using System.Collections.Specialized;
using System.ComponentModel;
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
	/// This dialog shows a caller-supplied page rather than a built-in one. Page, URL parameters
	/// and window size are kept in ViewState so they survive postbacks.
	/// </summary>
	public class CustomDialog : WebDialogBase, IPostBackEventHandler 
	{
		#region Dialog Specific Properties
		/// <summary>
		/// Property that is used to obtain the dialog's HTML Page
		/// </summary>
		[Category("WebDialog"), Description("Sets and gets the HTML Page displayed in the dialog window for this class.")]
		[DefaultValue(""), Bindable(false), Editor(typeof(System.Web.UI.Design.UrlEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public virtual string HTMLPage
		{
			get
			{
				object VarHTMLPage = this.ViewState["HTMLPage"];
				if (VarHTMLPage != null)
					return (string)VarHTMLPage;
				return "";
			}
			set
			{
				this.ViewState["HTMLPage"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's URL parameters
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the URL parameters as a single string.")]
		[Bindable(false)]
		public virtual string URLparameters
		{
			get
			{
				object VarURLparameters = this.ViewState["URLparameters"];
				if (VarURLparameters != null)
					return (string)VarURLparameters;
				return "";
			}
			set
			{
				this.ViewState["URLparameters"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's height
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the height the dialog window.")]
		[Bindable(false)]
		public virtual string Height
		{
			get
			{
				object VarHeight = this.ViewState["Height"];
				if (VarHeight != null)
					return (string)VarHeight;
				return "";
			}
			set
			{
				this.ViewState["Height"] = value;
			}
		}

		/// <summary>
		/// Property that is used to obtain the dialog's width
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the width the dialog window.")]
		[Bindable(false)]
		public virtual string Width
		{
			get
			{
				object VarWidth = this.ViewState["Width"];
				if (VarWidth != null)
					return (string)VarWidth;
				return "";
			}
			set
			{
				this.ViewState["Width"] = value;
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
			// URLparameters is appended with no separator, so it must carry its own "?" or "&",
			// e.g. "Page.htm" + "?id=5" gives "Page.htm?id=5".
			MessageBoxURL.Append(this.URLparameters);

			String TempMessageBoxURL = ResolveUrl(MessageBoxURL.ToString());

			// This override does not use the message argument.
			NameValueCollection DialogFeatures = GetFeatures("");
			return base.GetWebDialogOpenScript(TempMessageBoxURL, DialogFeatures);
		}

		/// <summary>
		/// Builds the window features used to display the web dialog
		/// </summary>
		/// <returns>A collection of dialog window features</returns>
		protected override NameValueCollection GetFeatures(String pMessage)
		{
			NameValueCollection Features = new NameValueCollection();
			// Height and Width pass through exactly as given, e.g. "300px". When unset they are
			// empty strings.
			Features["dialogHeight"] = this.Height;
			Features["dialogWidth"] = this.Width;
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
		private CustomDialogEventHandler DialogClosedEvent;

		/// <summary>
		/// Gets or sets the method that will handle the DialogClosed event raised by 
		/// the web dialog instance
		/// </summary>
		public event CustomDialogEventHandler DialogClosed
		{
			add {DialogClosedEvent += value;}
			remove {DialogClosedEvent -= value;}
		}
		/// <summary>
		/// Raises the DialogClosedEvent event
		/// </summary>
		/// <remarks>Override this method if you wish to perform specific actions in response 
		/// to the web dialog closing event</remarks>
		protected virtual void OnDialogClosed(CustomDialogEventArgs e)
		{
			// The event is raised only if a handler is attached. With none, the postback has no
			// effect here.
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
			// The raw postback argument from the dialog page goes to the event arguments unparsed.
			OnDialogClosed(new CustomDialogEventArgs(pEventArgument));
		}

		#endregion

	}
}
