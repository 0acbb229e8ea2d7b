/*
 * Typed selectable list of Explorer with lookup by index or name; its Selected backs
 * Application.ActiveExplorer.
 */
namespace SoldeTec
{
	public class ExplorerCollection: SelectableCollectionBase
	{
		public ExplorerCollection(object parent): base (false,  parent)
		{
		}

		public int Add(Explorer Explorer)
		{
			return base.Add(Explorer);
		}

		public void Remove(Explorer Explorer)
		{
			base.Remove(Explorer);
		}

		new public Explorer this[int index]
		{
			set {base[index] = value;}
			get {return (Explorer)base[index];}
		}

		/// <summary>
		/// Case-sensitive linear search returning the first explorer with that exact name, or null.
		/// </summary>
		public Explorer this[string name]
		{
			get
			{
				foreach(Explorer Explorer in this)
					if (Explorer.Name == name)
						return Explorer;
				return null;
			}
		}

		new public Explorer Selected
		{
			get{return (Explorer) base.Selected;}
			set{base.Selected = value;}
		}

		/// <summary>
		/// Only constructs; the explorer is not added until it is passed to Add.
		/// </summary>
		public Explorer New(string name, object tag, object parent)
		{
			return new Explorer(name, tag, parent);
		}
	}
}
