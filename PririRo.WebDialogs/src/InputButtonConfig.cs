/*
 * Names two button layouts, OK alone and OK plus Cancel, with the fixed values 0 and 1.
 */
using System;
using System.Web;
using System.Web.UI;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

namespace PririRo.WebDialogs
{	
	public enum InputButtonConfig
	{
		OK = 0,
		OKCancel = 1
	}
	
}
