/*
 * A named main menu that owns its item collection and re-raises each item click through its own
 * OnClick, so one subscription covers every item.
 */
namespace SoldeTec
{
	public class MainMenu : ItemBase
	{
		string _Name;

		readonly MainMenuItemCollection _Items;
		object _Tag;

		public event MainMenuItemClickHandler OnClick;

		public MainMenuItemCollection Items{get{return _Items;}}

		public string Name
		{
			set{_Name=value;}
			get{return _Name;}
		}

		public MainMenu(string name, object parent): base(parent)
		{
			_Name = name;
			_Items = new MainMenuItemCollection(this);
			// Wired here, so items added later through Items.Add report to this menu.
			_Items.OnClick += new MainMenuItemClickHandler(_Items_OnClick);

			ListenCollection(_Items);
		}

		private void _Items_OnClick(MainMenuItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}

		public object Tag
		{
			set{_Tag = value;}
			get{return _Tag;}
		}

	}
}
