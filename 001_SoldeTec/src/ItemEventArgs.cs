/*
 * Event arguments carrying one ItemBase, the item the event concerns.
 */
using System;

namespace SoldeTec
{
	public class ItemEventArgs : EventArgs
	{
		public ItemBase Item;

		public ItemEventArgs(ItemBase item): base()
		{
			Item = item;
		}
	}
}
