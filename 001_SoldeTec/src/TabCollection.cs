/*
 * Selectable list of Tab that drops a tab from itself when that tab raises OnClose, which is what
 * lets Application.Close empty Tabs.
 */
using System;

namespace SoldeTec
{
	public class TabCollection : SelectableCollectionBase
	{ 
		new public Tab Selected
		{
			set{base.Selected = value;}
			get{return (Tab) base.Selected;}
		}

		public TabCollection(object parent): base(false, parent)
		{

		}

		public int Add(Tab tab)
		{
			tab.OnClose += new ItemCloseHandler(tab_OnClose);
			return base.Add(tab);
		}


		public void Remove(Tab tab)
		{
			base.Remove(tab);
		}


		new public Tab this[int index]
		{
			set{base[index] = value;}
			get{return (Tab)base[index];}
		}

		public Tab New(string name, Document document)
		{
			return new Tab(name, document);
		}

		/// <summary>
		/// Matches Document by reference and returns the first tab showing it, or null.
		/// </summary>
		public Tab GetTabForDocument(Document document)
		{
			foreach(Tab tab in this)
			{
				if (tab.Document == document)
					return tab;
			}
			return null;
		}

		/// <summary>
		/// Senders that are not Tab are ignored.
		/// </summary>
		private void tab_OnClose(ItemBase item, EventArgs e)
		{
			if (item is Tab)
			{
				Remove((Tab)item);
			}
		}
	}
}
