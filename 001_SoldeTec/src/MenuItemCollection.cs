/*
 * Typed list of MenuItem that relays each member's OnClick to the collection's own OnClick, which
 * Menu subscribes to.
 */
using System.Collections;


namespace SoldeTec
{
	public class MenuItemCollection: CollectionBase
	{
		public event MenuItemClickHandler OnClick;

		public MenuItemCollection(object parent): base(parent)
		{
		}

		public int Add(MenuItem MenuItem)
		{
			MenuItem.OnClick += new MenuItemClickHandler(MenuItem_OnClick);
			return base.Add(MenuItem);
		}

		new public void Remove(MenuItem MenuItem)
		{
			// A new delegate on the same method and instance compares equal, so this detaches the
			// handler Add attached and the item stops reporting.
			MenuItem.OnClick -= new MenuItemClickHandler(MenuItem_OnClick);
			base.Remove(MenuItem);
		}


		new public MenuItem this[int index]
		{
			set {base[index] = value;}
			get {return (MenuItem)base[index];}
		}

		public MenuItem this[string name]
		{
			get
			{
				foreach(MenuItem node in this)
					if (node.Name == name)
						return node;
				return null;
			}
		}

		/// <summary>
		/// Builds an item without adding it, so its clicks are not relayed until Add.
		/// </summary>
		public MenuItem New(string name, string title, string iconName, object tag, object parent)
		{
			return new MenuItem(name, title, iconName, tag, parent);
		}

		private void MenuItem_OnClick(MenuItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}
	}
}
