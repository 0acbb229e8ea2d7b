/*
 * Describes one open item by name, type and id, with slots for an inspector, an inspector type and
 * a data object that start null and are filled later.
 */
namespace SoldeTec
{
	public class Document : ItemBase
	{
		string _Name;
		object _Id;
		string _Type;
		object _Inspector;
		object _DataObject;
		object _InspectorType;

		public object InspectorType
		{
			set{_InspectorType = value;}
			get{return _InspectorType;}
		}
		public object Inspector
		{ 
			set{_Inspector = value;} 
			get{return _Inspector;}
		}

		public object DataObject
		{ 
			set{_DataObject = value;} 
			get{return _DataObject;}
		}

		public string RSType 
		{ 
			set{_Type = value;} 
			get{return _Type;}
		}

		public object Id 
		{ 
			set{_Id = value;} 
			get{return _Id;}
		}

		public string Name 
		{ 
			set{_Name = value;} 
			get{return _Name;}
		}

		/// <summary>
		/// The id arrives as a string, but Id is typed object, so it can later hold any value.
		/// </summary>
		public Document(string name, string type, string id, object parent): base(parent)
		{
			_Type = type;
			_Id = id;
			_Name = name;
			_DataObject= null;
			_Inspector= null;
			_InspectorType = null;
		}

	}
}
