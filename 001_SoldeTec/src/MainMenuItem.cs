/*
 * A named menu entry with an icon name and tag; Click raises OnClick with this item and the
 * caller's source, and does nothing when no handler is attached.
 */
using System.Windows.Forms;

namespace SoldeTec
{
	public class MainMenuItem : ItemBase
	{
		string _Name;
		string _IconName;
		object _Tag;

		public event MainMenuItemClickHandler OnClick;

		public object Tag
		{
			set{_Tag = value;}
			get{return _Tag;}
		}

		public string IconName
		{
			set{_IconName = value;}
			get{return _IconName;}
		}

		public string Name
		{
			set{_Name= value;}
			get{return _Name;}
		}

		public MainMenuItem(string name, string iconName, object tag, object parent): base(parent)
		{
			_Name = name;
			_IconName = iconName;
			_Tag = tag;
		}

		public void Click(object source)
		{
			if (OnClick != null)
				OnClick(this, source);
		}
	}
}
