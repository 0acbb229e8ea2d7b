/*
 * Typed selectable list of Inspector with lookup by index or name; its Selected backs
 * Application.ActiveInspector.
 */
namespace SoldeTec
{
	public class InspectorCollection: SelectableCollectionBase
	{
		public InspectorCollection(object parent): base (false,  parent)
		{
		}

		public int Add(Inspector Inspector)
		{
			return base.Add(Inspector);
		}

		public void Remove(Inspector Inspector)
		{
			base.Remove(Inspector);
		}

		new public Inspector this[int index]
		{
			set {base[index] = value;}
			get {return (Inspector)base[index];}
		}

		/// <summary>
		/// Case-sensitive linear search returning the first inspector with that exact name, or
		/// null.
		/// </summary>
		public Inspector this[string name]
		{
			get
			{
				foreach(Inspector Inspector in this)
					if (Inspector.Name == name)
						return Inspector;
				return null;
			}
		}

		new public Inspector Selected
		{
			get{return (Inspector) base.Selected;}
			set{base.Selected = value;}
		}

		/// <summary>
		/// Only constructs; the inspector is not added until it is passed to Add.
		/// </summary>
		public Inspector New(string name, object tag, object parent)
		{
			return new Inspector(name, tag, parent);
		}
	}
}
