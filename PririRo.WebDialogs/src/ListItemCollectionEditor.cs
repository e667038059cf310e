using System;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Web.UI.Design;
using System.Web.UI.WebControls;

namespace PririRo.WebDialogs
{
	/// <summary>
	/// ListItemCollectionEditor editor class, used to display ListItemCollection editor.
	/// </summary>
	public class ListItemCollectionEditor : System.Drawing.Design.UITypeEditor 
	{
		IWindowsFormsEditorService mEditorService = null;
		
		public ListItemCollectionEditor()
		{
		}

		/// <summary>
		/// Provide support to the PropertyGrid in Visual Studio that provides a button that
		/// calls this API method when the operator clicks the button
		/// </summary>
		public override object EditValue(ITypeDescriptorContext pContext, IServiceProvider pProvider, object pValue)
		{
			// The editor works only with a context, an instance and a service provider. Otherwise
			// the value comes back unchanged.
			if (pContext != null && pContext.Instance != null && pProvider != null)
			{
				// Only the two dialogs with an Items property are edited here. Other hosts get
				// their value back untouched.
				if (pContext.Instance is DropDownDialog || pContext.Instance is ListBoxDialog)
				{
					// Store the edit service for showing the editor form
					mEditorService = (IWindowsFormsEditorService)pProvider.GetService(typeof(IWindowsFormsEditorService));
					// Without the Windows Forms editor service no form can be shown, so the value
					// is returned as it is. The value is cast to string, so it must be a string or
					// null. Any result other than OK keeps the old value.
					if (mEditorService != null)
					{
						// Pass in the property value
						ListItemCollectionEditorForm EditorForm = new ListItemCollectionEditorForm((string)pValue);

						// Open the edit form to edit the value
						if (mEditorService.ShowDialog(EditorForm) == System.Windows.Forms.DialogResult.OK)
						{
							// Set the new return value
							pValue = EditorForm.ListItems;
						}
						EditorForm.Dispose();

						// Return the new value
						return pValue;
					}

					// Return the existing value
					return pValue;
				}
			}
			return pValue;
		}

		/// <summary>
		/// Provide support to the PropertyGrid in Visual Studio that provides a button in
		/// PropertyGrid to call the Edit method, this method is called if this GetEditStyle
		/// returns UITypeEditorEditStyle.Modal
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext pContext)
		{
			if (pContext != null && pContext.Instance != null)
			{
				// Modal makes the property grid show an ellipsis button that calls EditValue.
				return UITypeEditorEditStyle.Modal; 
			}
			return base.GetEditStyle(pContext);
		}
	}
}
