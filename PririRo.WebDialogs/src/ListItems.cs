#region Namespaces

using System;
using System.Collections;

#endregion

namespace PririRo.WebDialogs
{

	public class ListItems : System.Collections.CollectionBase
	{

		/// <summary>
		/// A null entry throws ArgumentNullException.
		/// </summary>
		public void Add(ListItem pListItem)
		{
			List.Add(pListItem);
		} // Public Void Add

		/// <summary>
		/// Removing an entry that is not in the list throws ArgumentException.
		/// </summary>
		public void Remove(ListItem pListItem)
		{
			List.Remove(pListItem);
		} // Public Void Remove


		public ListItem this[int pIndex]
		{
			get
			{
				return (ListItem) List[pIndex];
			} // End Get
		} // Public Get

	} // Public Class ListItems
} // Namespace PririRo.WebDialogs
