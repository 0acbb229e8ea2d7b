/*
 * Event data for an item, carrying its name, type, id and an integer descriptor, each set by the
 * constructor.
 */
using System;

namespace SoldeTec
{
	public class RSItemArgs : EventArgs
	{
		public string ItemType;

		public string ItemId;

		public string ItemName;

		public int Descriptor;

		public RSItemArgs(string itemName, string itemType, string itemId, int descriptor)
		{
			ItemType = itemType;
			ItemId = itemId;
			ItemName = itemName;
			Descriptor = descriptor;
		}
	}

	
}
