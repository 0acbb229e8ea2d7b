/*
 * A named explorer with an untyped tag, kept in ExplorerCollection and selectable as
 * Application.ActiveExplorer.
 */
namespace SoldeTec
{
	public class Explorer: ItemBase
	{
		string _Name;
		object _Tag;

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

		public Explorer(string name, object tag, object parent): base(parent)
		{
			_Name = name;
			_Tag = tag;
		}
	}
}
