/*
 * Gives two button layouts, OK or OK with Cancel, fixed at 0 and 1.
 */
using System.Web;
using System.Web.UI;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

namespace PririRo.WebDialogs
{	
	public enum ListBoxButtonConfig
	{
		OK = 0,
		OKCancel = 1
	}
}
