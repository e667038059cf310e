/*
 * Supplies design-time rendering for dialog controls: the designer shows the standard placeholder
 * box instead of the control's own output.
 */
using System.ComponentModel.Design;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using System.Windows.Forms.Design;


namespace PririRo.WebDialogs
{
	// create our class designer (nothing special)
	public class WebDialogDesigner : System.Web.UI.Design.ControlDesigner
	{
		public override string GetDesignTimeHtml()
		{
			return CreatePlaceHolderDesignTimeHtml();
		}		
	}	
}
