/*
 * Typed list of ToolBarItem that relays each member's clicks to its own OnClick, subscribing in
 * Add and unsubscribing in Remove; ToolBar listens here.
 */
using System.Collections;

namespace SoldeTec
{
	public class ToolBarItemCollection: CollectionBase
	{
		public event ToolBarItemClickHandler OnClick;

		public ToolBarItemCollection(object parent): base(parent)
		{
		}

		public int Add(ToolBarItem ToolBarItem)
		{
			ToolBarItem.OnClick += new ToolBarItemClickHandler(ToolBarItem_OnClick);
			return base.Add(ToolBarItem);
		}

		new public void Remove(ToolBarItem ToolBarItem)
		{
			ToolBarItem.OnClick -= new ToolBarItemClickHandler(ToolBarItem_OnClick);
			base.Remove(ToolBarItem);
		}

		new public ToolBarItem this[int index]
		{
			set {base[index] = value;}
			get {return (ToolBarItem)base[index];}
		}

		public ToolBarItem this[string name]
		{
			get
			{
				foreach(ToolBarItem node in this)
					if (node.Name == name)
						return node;
				return null;
			}
		}

		/// <summary>
		/// Gives the item this collection as parent but does not add it, so its clicks are not
		/// relayed until Add.
		/// </summary>
		public ToolBarItem New(string name, string iconName, object tag)
		{
			return new ToolBarItem (name, iconName, tag, this);
		}

		private void ToolBarItem_OnClick(ToolBarItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}

		/// <summary>
		/// Reference comparison on object tags: a boxed number equal in value to a stored tag
		/// returns null.
		/// </summary>
		public ToolBarItem FindByTag(object tag)
		{
			foreach(ToolBarItem node in this)
				if (node.Tag == tag)
					return node;
			return null;
		}

	}
}
