/*
 * Typed list of Menu with lookup by index or name; it does not relay clicks.
 */
using System.Collections;

namespace SoldeTec
{
	public class MenuCollection: CollectionBase
	{
		public MenuCollection(object parent): base(parent)
		{
		}

		public int Add(Menu Menu)
		{
			return base.Add(Menu);
		}

		new public void Remove(Menu Menu)
		{
			base.Remove(Menu);
		}

		new public Menu this[int index]
		{
			set {base[index] = value;}
			get {return (Menu)base[index];}
		}

		/// <summary>
		/// Returns the first menu whose Name equals the argument exactly, or null.
		/// </summary>
		public Menu this[string name]
		{
			get
			{
				foreach(Menu Menu in this)
					if (Menu.Name == name)
						return Menu;
				return null;
			}
		}

		/// <summary>
		/// Only constructs; call Add to keep it.
		/// </summary>
		public Menu New(string name, string iconName, object tag, object parent)
		{
			return new Menu(name, iconName, tag, parent);
		}
	}
}
