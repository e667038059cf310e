/*
 * Turns the response string posted back by each dialog into typed event data. The response is
 * split on '~': the first field is a code parsed as Int16 and the second is the button name. A
 * third field, where present, holds the entered text, the chosen drop-down value, or list values
 * separated by '`'. An empty response sets only Button to "", leaving Code 0 and any value null,
 * while CustomDialogEventArgs keeps the raw string instead.
 */
using System;

namespace PririRo.WebDialogs
{
	public enum CodeVisible
	{
		/// <summary>
		/// Lowercase member names are kept, so ToString gives "visible" or "hidden".
		/// </summary>
		visible,hidden
	}

	public class MessageDialogEventArgs : EventArgs
	{
	
		private Int16 mCode;
		private string mButton;
		
		public Int16 Code
		{
			get
			{
				return mCode;
			}
			set
			{
				mCode = value;
			}
		}

		public string Button
		{
			get
			{
				return mButton;
			}
			set
			{
				mButton = value;
			}
		}

		public MessageDialogEventArgs(string pResponse)
		{
			if (pResponse.Length < 1)
			{
				mButton = "";
				return;
			}
			string[] lArgs = pResponse.Split('~');
			// "2~Yes" gives Code 2 and Button "Yes"; a non-numeric code throws FormatException,
			// one outside the Int16 range throws OverflowException, and a response with no '~'
			// fails with IndexOutOfRangeException on lArgs[1].
			this.mCode = Convert.ToInt16(lArgs[0]);		
			this.mButton = lArgs[1];	
		}
	}

	public delegate void InputDialogEventHandler(object sender, InputDialogEventArgs e);


	public class InputDialogEventArgs : EventArgs
	{
	
		private Int16 mCode;
		private string mButton;
		private string mInputValue;
		
		public Int16 Code
		{
			get
			{
				return mCode;
			}
			set
			{
				mCode = value;
			}
		}

		public string Button
		{
			get
			{
				return mButton;
			}
			set
			{
				mButton = value;
			}
		}
		public string InputValue
		{
			get
			{
				return mInputValue;
			}
			set
			{
				mInputValue = value;
			}
		}

		public InputDialogEventArgs(string pResponse)
		{
			if (pResponse.Length < 1)
			{
				mButton = "";
				return;
			}
			string[] lArgs = pResponse.Split('~');
			this.mCode = Convert.ToInt16(lArgs[0]);		
			this.mButton = lArgs[1];
			// A third field is required here; "1~OK~hello" gives InputValue "hello", and a
			// two-field response throws.
			this.mInputValue = lArgs[2];
			
		}
	}

	public delegate void DropDownDialogEventHandler(object sender, DropDownDialogEventArgs e);


	public class DropDownDialogEventArgs : EventArgs
	{
	
		private Int16 mCode;
		private string mButton;
		private string mDropDownValue;
		
		public Int16 Code
		{
			get
			{
				return mCode;
			}
			set
			{
				mCode = value;
			}
		}

		public string Button
		{
			get
			{
				return mButton;
			}
			set
			{
				mButton = value;
			}
		}
		public string DropDownValue
		{
			get
			{
				return mDropDownValue;
			}
			set
			{
				mDropDownValue = value;
			}
		}

		public DropDownDialogEventArgs(string pResponse)
		{
			if (pResponse.Length < 1)
			{
				mButton = "";
				return;
			}
			string[] lArgs = pResponse.Split('~');
			this.mCode = Convert.ToInt16(lArgs[0]);		
			this.mButton = lArgs[1];
			// As with input, the value is the third field and must be present.
			this.mDropDownValue = lArgs[2];			
		}
	}

	public delegate void ListBoxDialogEventHandler(object sender, ListBoxDialogEventArgs e);


	public class ListBoxDialogEventArgs : EventArgs
	{
	
		private Int16 mCode;
		private string mButton;
		private string[] mListBoxValues;
		
		public Int16 Code
		{
			get
			{
				return mCode;
			}
			set
			{
				mCode = value;
			}
		}

		public string Button
		{
			get
			{
				return mButton;
			}
			set
			{
				mButton = value;
			}
		}
		public string[] ListBoxValues
		{
			get
			{
				return mListBoxValues;
			}
			set
			{
				mListBoxValues = value;
			}
		}

		public ListBoxDialogEventArgs(string pResponse)
		{
			if (pResponse.Length < 1)
			{
				mButton = "";
				return;
			}
			string[] lArgs = pResponse.Split('~');
			this.mCode = Convert.ToInt16(lArgs[0]);		
			this.mButton = lArgs[1];
			// Values are filled only when there are exactly three fields: "1~OK~a`b" gives ["a",
			// "b"], while "1~OK" leaves ListBoxValues null.
			if (lArgs.Length == 3)
			{
				this.mListBoxValues = lArgs[2].Split('`');
			}
		}
	}

	public delegate void CustomDialogEventHandler(object sender, CustomDialogEventArgs e);

	public class CustomDialogEventArgs : EventArgs
	{
		private string mResponse;

		public string Response
		{
			get
			{
				return mResponse;
			}
			set
			{
				mResponse = value;
			}
		}

		public CustomDialogEventArgs(string pResponse)
		{
			if (pResponse.Length < 1)
			{
				mResponse = "";
				return;
			}
			// Unlike the other argument types, the text is stored whole without splitting.
			mResponse = pResponse;
		}

	}
}
