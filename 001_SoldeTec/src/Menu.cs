/*
 * A named menu that creates its MenuItemCollection in the constructor and re-raises every item
 * click through its own OnClick.
 */
namespace SoldeTec
{
	public class Menu: ItemBase
	{
		string _Name;
		object _Tag;
		MenuItemCollection _Items;

		public event MenuItemClickHandler OnClick;
		public MenuItemCollection Items{get{return _Items;}}

		public object Tag
		{
			set{_Tag = value;}
			get{return _Tag;}
		}

		public string Name
		{
			set{_Name= value;}
			get{return _Name;}
		}

		public Menu(string name, string iconName, object tag, object parent): base(parent)
		{
			_Name = name;
			_Tag = tag;
			_Items = new MenuItemCollection(parent);
			ListenCollection(_Items);
			// Subscribed once here, so items added later through Items.Add report clicks to this
			// menu.
			_Items.OnClick += new MenuItemClickHandler(_Items_OnClick);
		}

		private void _Items_OnClick(MenuItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}
	}
}
