using System;

namespace PririRo.WebDialogs
{
	public class ListItem
	{

		/// <summary>
		/// Text starts as an empty string, so it reads as null only if null is assigned.
		/// </summary>
		private string mText = String.Empty;

		/// <summary>
		/// Default constructor
		/// </summary>
		public ListItem() 
		{
		}

		/// <summary>
		/// Property that is used to get or set the item's text.
		/// </summary>
		public string Text 
		{
			get 
			{ 
				return mText; 
			}
			set 
			{ 
				mText = value; 
			}
		}
	}
}
