/*
 * A named toolbar that owns its ToolBarItemCollection and re-raises each item click through
 * OnClick, the middle link between items and ToolBarCollection.
 */
namespace SoldeTec
{
	public class ToolBar : ItemBase
	{
		string _Name;
		readonly ToolBarItemCollection _Items;
		object _Tag;

		public event ToolBarItemClickHandler OnClick;
		public ToolBarItemCollection Items{get{return _Items;}}

		public string Name
		{
			set{_Name=value;}
			get{return _Name;}
		}

		public ToolBar(string name, object parent): base(parent)
		{
			_Name = name;
			_Items = new ToolBarItemCollection(this);
			// Wired before any item exists, so items added later through Items.Add reach OnClick.
			_Items.OnClick += new ToolBarItemClickHandler(_Items_OnClick);

			ListenCollection(_Items);

		}

		private void _Items_OnClick(ToolBarItem item, object source)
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
