/*
 * Selection mode a list box dialog sends its page by name.
 */
namespace PririRo.WebDialogs
{
	public enum ListBoxSelectType
	{
		Single = 0,
		Multiple = 1
	}
}
