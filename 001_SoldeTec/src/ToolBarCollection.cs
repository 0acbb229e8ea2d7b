/*
 * Typed list of ToolBar that subscribes to each added toolbar's OnClick and re-raises it, so one
 * handler here hears clicks from every item on every toolbar.
 */
using System.Collections;

namespace SoldeTec
{
	public class ToolBarCollection: CollectionBase
	{
		public event ToolBarItemClickHandler OnClick;

		public ToolBarCollection(object parent): base (parent)
		{

		}

		public int Add(ToolBar ToolBar)
		{
			ToolBar.OnClick += new ToolBarItemClickHandler(ToolBar_OnClick);
			return base.Add(ToolBar);
		}

		new public void Remove(ToolBar ToolBar)
		{
			base.Remove(ToolBar);
		}

		new public ToolBar this[int index]
		{
			set {base[index] = value;}
			get {return (ToolBar)base[index];}
		}

		public ToolBar this[string name]
		{
			get
			{
				foreach(ToolBar toolbar in this)
					if (toolbar.Name == name)
						return toolbar;
				return null;
			}
		}

		public ToolBar New(string name)
		{
			return new ToolBar(name, this);
		}

		/// <summary>
		/// Last link of the chain ToolBarItem.Click, ToolBarItemCollection, ToolBar, here; the item
		/// and source pass through unchanged.
		/// </summary>
		private void ToolBar_OnClick(ToolBarItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}


	}
}
