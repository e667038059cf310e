using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Text;
using System.Reflection;
using System.IO;
using Xheo.Licensing;

namespace PririRo.WebDialogs
{
	/// <summary>
	/// The designer attribute ties design-time rendering to WebDialogDesigner. The license provider
	/// attribute is what LicenseManager.Validate in the constructor consults.
	/// </summary>
	[Designer(typeof(PririRo.WebDialogs.WebDialogDesigner))]
	[LicenseProvider(typeof(Xheo.Licensing.ExtendedLicenseProvider))]
	/// <summary>
	/// Abstract class that is the base for all web dialog classes.  Specialized web dialog
	/// classes inherit from this adding support for special dialog functionality.
	/// </summary>
	public abstract class WebDialogBase : Control, System.IDisposable
	{
		/// <summary>
		/// License object for components
		/// </summary>
		private License mLicense = null;

		/// <summary>
		/// The key used to register web dialog client-side JavaScript scripts,
		/// stylesheets, and arrays
		/// </summary>
		private string mScriptKey = "PririRo.WebDialogs.WebDialogBase";
		
		/// <summary>
		/// Default constructor
		/// </summary>
		public WebDialogBase():base()
		{
			// LicenseManager.Validate throws a LicenseException when no license can be granted, so
			// an unlicensed dialog cannot be constructed.
			mLicense = LicenseManager.Validate(typeof(WebDialogBase), this);
		}

		/// <summary>
		/// Handles the Dispose method for the control and its resources.
		/// </summary>
		public override void Dispose()
		{
			// The base control is disposed first. The license is released afterwards and set to
			// null so a second Dispose does not release it again.
			base.Dispose();

			// Dispose of the license object to cleanup resources
			if (mLicense != null)
			{
				mLicense.Dispose();
				mLicense = null;
			}
		}

		#region Properties
		/// <summary>
		/// Property that is used to obtain the dialog's code.
		/// </summary>
		[Category("WebDialog"), Description("Optional: Gets or sets the dialog's code value.")]
		[Bindable(false)]
		public virtual short Code
		{
			get
			{
				// ViewState holds a boxed short, and an unset code reads as 0.
				object VarCode = this.ViewState["Code"];
				if (VarCode != null)
					return (short)VarCode;
				return 0;
			}
			set
			{
				this.ViewState["Code"] = value;
			}
		}

		#endregion

		#region Rendering Support Methods

		// Handle the PreRender event by registing dialog HTML arrays.
		/// <summary>
		/// Handle the PreRender event by registing web dialog HTML element arrays.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPreRender(EventArgs e)
		{
			base.OnPreRender (e);
			// This runs on every PreRender, so each dialog instance adds its own entry to the
			// client WebDialogs array. The shared script block and the init call are registered
			// once per page under mScriptKey.
			RegisterClientScript();
		}

		#endregion
		
		#region Client Script Render Support Methods 

		/// <summary>
		/// Registers the web dialog JavaScript client-side script
		/// </summary>
		protected virtual void RegisterClientScript()
		{
			// Register HTML element array for web dialog
			Page.RegisterArrayDeclaration("WebDialogs", "'" + ClientID + "', \"" +
				Page.GetPostBackEventReference(this,"@WebDialogResponse@") + "\"");

			// Register the web dialog JavaScript script if it doesn't exist
			if (!Page.IsClientScriptBlockRegistered(mScriptKey))
			{
				// Read the JavaScript code from an embedded resource file
				try
				{
					Assembly ResAssembly = Assembly.GetExecutingAssembly();
					// The name must match the embedded file's namespace-qualified resource name.
					// With no such resource the stream is null, the StreamReader constructor
					// throws into the catch, and no script block is registered.
					Stream ResStream = ResAssembly.GetManifestResourceStream("PririRo.WebDialogs.WebDialogScript.js");
					using(StreamReader reader = new StreamReader(ResStream))
					{
						string JavaScriptBlock = "<script language='javascript' type='text/javascript' >\r\n<!--\r\n" + reader.ReadToEnd() + "\r\n//-->\r\n</script>";
						Page.RegisterClientScriptBlock(mScriptKey, JavaScriptBlock);
					}
				}
				catch (System.Exception e)
				{
					Console.WriteLine("The file could not be read:");
					Console.WriteLine(e.Message);				
				}
			}

			// Call JavaScript method to intialize dialog array on startup if it doesn't exist
			if (!Page.IsStartupScriptRegistered(mScriptKey))
			{
				// This is registered only when no startup script already holds mScriptKey. Open
				// registers under a key of its own dialog, so this init block is registered whether
				// or not a dialog was opened before PreRender.
				Page.RegisterStartupScript(mScriptKey, "<script language='javascript' type='text/javascript' >"
					+ "<!--" + "WebDialog_Init();" + "//-->" + "</script>");
			}
		}
		#endregion

		#region General Support Methods 
		/// <summary>
		/// Generates the client-side HTML needed to open the web dialog
		/// </summary>
		/// <returns>A string containing JavaScript to open a specific web dialog</returns>
		protected abstract string GetWebDialogOpenScript();

		/// <summary>
		/// Generates the client-side HTML needed to open the web dialog
		/// </summary>
		/// <returns>A string containing JavaScript to open a specific web dialog</returns>
		protected virtual string GetWebDialogOpenScript(String pURL, NameValueCollection pFeatures)
		{
			// Create open JavaScript string
			StringBuilder WebDialogOpenScript = new StringBuilder();						

			// Create open JavaScript string
			WebDialogOpenScript.Append("WebDialog_Open('");
			// The URL is escaped because it is written inside a single-quoted JavaScript literal.
			WebDialogOpenScript.Append(EncodeJavaScriptString(pURL));
			WebDialogOpenScript.Append("', '");
			WebDialogOpenScript.Append(ClientID);
			WebDialogOpenScript.Append("', '");

			//build the features list 
			// This tracks the first feature so ";" goes only between entries, e.g.
			// "dialogHeight:132px;dialogWidth:303px;center:yes".
			bool FirstFeature = true;
			foreach (String FeatureKey in pFeatures.AllKeys)
			{
				if (!FirstFeature)
				{
					WebDialogOpenScript.Append(";");
				}
				else
				{
					FirstFeature = false;
				}
				WebDialogOpenScript.Append(FeatureKey);
				WebDialogOpenScript.Append(":");
				WebDialogOpenScript.Append(EncodeJavaScriptString(pFeatures[FeatureKey]));
			}

			WebDialogOpenScript.Append("')");	
			return WebDialogOpenScript.ToString();
		}

		/// <summary>
		/// Escapes a value for use inside a single-quoted JavaScript string literal
		/// within an HTML script block
		/// </summary>
		private static string EncodeJavaScriptString(string pValue)
		{
			// A null value yields an empty literal.
			if (pValue == null)
				return "";
			StringBuilder Encoded = new StringBuilder(pValue.Length);
			foreach (char c in pValue)
			{
				switch (c)
				{
					case '\\':
						Encoded.Append("\\\\");
						break;
					case '\'':
						Encoded.Append("\\'");
						break;
					case '"':
						Encoded.Append("\\\"");
						break;
					default:
						if (c < ' ' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
							Encoded.Append("\\u" + ((int)c).ToString("x4"));
						else
							Encoded.Append(c);
						break;
				}
			}
			return Encoded.ToString();
		}

		/// <summary>
		/// Builds the window features used to display the web dialog
		/// </summary>
		/// <returns>A collection of dialog window features</returns>
		protected abstract NameValueCollection GetFeatures(String pMessage);

		/// <summary>
		/// Opens the web dialog, passes in the dialog code
		/// </summary>
		public void Open(short pCode)
		{
			// The code is stored before the script is built, so the open URL carries the new code.
			Code = pCode;
			// RegisterStartupScript ignores a key that is already registered, and the key holds the
			// dialog's client id, so only the first Open of each dialog in a request takes effect.
			Page.RegisterStartupScript( mScriptKey + "." + ClientID, "<script language='javascript' type='text/javascript'>\r\n" + 
				"<!--\r\n" + GetWebDialogOpenScript() + ";\r\n" + "// -->\r\n" + "</script>" );			
		}

		/// <summary>
		/// Opens the web dialog.
		/// </summary>
		public void Open()
		{
			Page.RegisterStartupScript( mScriptKey + "." + ClientID, "<script language='javascript' type='text/javascript'>\r\n" + 
				"<!--\r\n" + GetWebDialogOpenScript() + ";\r\n" + "// -->\r\n" + "</script>" );			
		}
		#endregion
	}
}
