/*
 * Typed selectable list of Document; Application.ActiveDocument reads and writes its Selected, and
 * its indexer is private.
 */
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

		/// <summary>
		/// Creates a Document with no parent without adding it; call Add to keep it.
		/// </summary>
		public Document New(string name, string type, string id)
		{
			return new Document(name, type, id, null);
		}

		public DocumentCollection(object parent): base(false, parent)
		{

		}
	}
}
