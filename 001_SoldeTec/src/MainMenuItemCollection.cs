/*
 * Typed list of MainMenuItem that relays each member's clicks to its own OnClick, subscribing in
 * Add and unsubscribing in Remove; MainMenu listens here.
 */
using System.Collections;

namespace SoldeTec
{
	public class MainMenuItemCollection: CollectionBase
	{
		public event MainMenuItemClickHandler OnClick;

		public MainMenuItemCollection(object parent): base(parent)
		{
		}

		public int Add(MainMenuItem MainMenuItem)
		{
			// Adding the same item twice subscribes twice, so one click is then reported twice.
			MainMenuItem.OnClick += new MainMenuItemClickHandler(MainMenuItem_OnClick);
			return base.Add(MainMenuItem);
		}

		new public void Remove(MainMenuItem MainMenuItem)
		{
			MainMenuItem.OnClick -= new MainMenuItemClickHandler(MainMenuItem_OnClick);
			base.Remove(MainMenuItem);
		}

		new public MainMenuItem this[int index]
		{
			set {base[index] = value;}
			get {return (MainMenuItem)base[index];}
		}

		public MainMenuItem this[string name]
		{
			get
			{
				foreach(MainMenuItem item in this)
					if (item.Name == name)
						return item;
				return null;
			}
		}

		public MainMenuItem New(string name, string iconName, object tag)
		{
			return new MainMenuItem(name, iconName, tag, this);
		}

		private void MainMenuItem_OnClick(MainMenuItem item, object source)
		{
			if (OnClick != null)
				OnClick(item, source);
		}

		/// <summary>
		/// Tags are compared by reference as object, so a boxed value equal in content to a stored
		/// tag does not match.
		/// </summary>
		public MainMenuItem FindByTag(object tag)
		{
			foreach(MainMenuItem mi in this)
				if (mi.Tag == tag)
					return mi;
			return null;
		}


	}
}
