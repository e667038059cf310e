using System;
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
	}
}
