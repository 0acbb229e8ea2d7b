/*
 * A named inspector with an untyped tag that can also point to its Document and Tab; both links
 * start null until a caller sets them.
 */
namespace SoldeTec
{
	public class Inspector: ItemBase
	{
		string _Name;
		object _Tag;
		Document _Document;
		Tab _Tab;

		public Document Document{get{return _Document;} set{_Document = value;}}
		public Tab Tab{get{return _Tab;} set{_Tab = value;}}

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



		public Inspector(string name, object tag, object parent): base(parent)
		{
			_Name = name;
			_Tag = tag;
		}
	}
}
