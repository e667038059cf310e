using System;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Web.UI;

namespace PririRo.WebDialogs.Tests
{
	/// <summary>
	/// Makes a dialog without running WebDialogBase's constructor, so tests begin behind the
	/// licence check that the constructor holds.
	/// </summary>
	static class Unlicensed
	{
		public static T Dialog<T>() where T : WebDialogBase
		{
			T dialog = (T)FormatterServices.GetUninitializedObject(typeof(T));
			typeof(Control).GetConstructor(Type.EmptyTypes).Invoke(dialog, null);
			typeof(WebDialogBase).GetField("mScriptKey", BindingFlags.NonPublic | BindingFlags.Instance)
				.SetValue(dialog, "PririRo.WebDialogs.WebDialogBase");
			return dialog;
		}

		/// <summary>
		/// The dialog with the given id in a page at ~/WebForm1.aspx of an application at /.
		/// </summary>
		public static T InPage<T>(string id) where T : WebDialogBase
		{
			AppDomain.CurrentDomain.SetData(".appVPath", "/");
			AppDomain.CurrentDomain.SetData(".appPath", Path.GetTempPath().TrimEnd('/') + "/");
			T dialog = Dialog<T>();
			dialog.ID = id;
			new Page { AppRelativeVirtualPath = "~/WebForm1.aspx" }.Controls.Add(dialog);
			return dialog;
		}

		public static void PreRender(Control control)
		{
			typeof(Control).GetMethod("OnPreRender", BindingFlags.NonPublic | BindingFlags.Instance)
				.Invoke(control, new object[] { EventArgs.Empty });
		}

		/// <summary>
		/// What the page renders of its registered scripts, through the writer of Mono's
		/// ClientScriptManager that is named: WriteArrayDeclares, WriteClientScriptBlocks or
		/// WriteStartupScriptBlocks.
		/// </summary>
		public static string Rendered(Control control, string writer)
		{
			StringWriter text = new StringWriter();
			typeof(ClientScriptManager).GetMethod(writer, BindingFlags.NonPublic | BindingFlags.Instance)
				.Invoke(control.Page.ClientScript, new object[] { new HtmlTextWriter(text) });
			return text.ToString();
		}
	}
}
