namespace SoldeTec
{
	public class DocumentCollection : SelectableCollectionBase
	{


		public int Add	(Document doc)
		{
			return base.Add (doc);
		}


		new private Document this[int index]
		{
			get{return (Document)base[index];}
		}


		new public Document Selected
		{
			set{base.Selected = value;}
			get{return (Document) base.Selected;}
		}

		public Document New(string name, string type, string id)
		{
			Document item = new Document(name, type, id, null);
			return item;
		}

		public DocumentCollection(object parent): base(false, parent)
		{

		}
	}
}
