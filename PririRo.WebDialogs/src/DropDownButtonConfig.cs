/*
 * Defines the two button layouts, OK alone or OK with Cancel, numbered 0 and 1.
 */
using System.Web;
using System.Web.UI;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

namespace PririRo.WebDialogs
{	
	public enum DropDownButtonConfig
	{
		OK = 0,
		OKCancel = 1
	}
}
