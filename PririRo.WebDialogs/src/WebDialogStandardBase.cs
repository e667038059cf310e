using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

namespace PririRo.WebDialogs
{
	/// <summary>
	/// Base class for the standard web dialogs that show a message and a code.
	/// </summary>
	public abstract class WebDialogStandardBase : WebDialogBase
	{
		#region Properties
		/// <summary>
		/// Property that is used to obtain the dialog's message.
		/// </summary>
		[Category("WebDialog"), Description("Gets or sets the dialog's message text.")]
		[Bindable(false)]
		public virtual string Message
		{
			get
			{
				// An unset message reads as an empty string, so the URL still gets "message=" with
				// no value.
				object VarMessage = this.ViewState["Message"];
				if (VarMessage != null)
					return (string)VarMessage;
				return "";
			}
			set
			{
				this.ViewState["Message"] = value;
			}
		}

		/// <summary>
		/// Property that is used to set the code visibility setting.
		/// </summary>
		[Category("WebDialog"), Description("Shows or hides the dialog's code value.")]
		[Bindable(false)]
		public virtual CodeVisible CodeVisibility
		{
			get
			{
				// The code is shown unless set otherwise, and the value is stored boxed as the
				// CodeVisible enum.
				object VarCodeVisible = this.ViewState["CodeVisibility"];
				if (VarCodeVisible != null)
					return (CodeVisible)VarCodeVisible;
				return CodeVisible.visible;
			}
			set
			{
				this.ViewState["CodeVisibility"] = value;
			}
		}
		#endregion
	}
}
