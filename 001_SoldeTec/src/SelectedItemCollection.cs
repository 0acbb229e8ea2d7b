/*
 * Plain list of ItemBase whose Add, Remove and indexer hide the base members with ItemBase-typed
 * versions.
 */
using System.Collections;

namespace SoldeTec
{
	public class SelectedItemCollection: CollectionBase
	{
		public SelectedItemCollection(object parent): base(parent)
		{
		}

		new public int Add(ItemBase item)
		{
			return base.Add(item);
		}

		new public void Remove(ItemBase item)
		{
			base.Remove(item);
		}
		

		new public ItemBase this[int index]
		{
			set {base[index] = value;}
			get {return base[index];}
		}
		
	}
}
