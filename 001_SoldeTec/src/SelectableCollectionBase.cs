/*
 * Adds selection tracking to CollectionBase: SelectedItems holds the selected members and
 * _Selected holds the current one. Selection usually starts at an item. Setting the item's
 * Selected raises OnSelect, item_OnSelect updates SelectedItems, and the add, remove and clear
 * events of SelectedItems then set _Selected and raise OnSelectionChanged. Setting this class's
 * Selected property runs the other way: it changes SelectedItems first and then the item's own
 * flag, which loops back through item_OnSelect.
 */
using System;
using System.Collections;

namespace SoldeTec
{
	/// <summary>
	/// Collection class that inherits from CollectionBase and 
	/// does not allow the Selected property to be set to 
	/// items that are not in the collection.
	/// </summary>
	public abstract class SelectableCollectionBase : CollectionBase
	{
		public event SelectionChangeHandler OnSelectionChanged;

		/// <summary>
		/// Sets the MultiSelect property
		/// </summary>
		public bool MultiSelect
		{
			get { return _MultiSelect; }
			set { _MultiSelect = value; }
		}

		public void NotifySelectionChanged( ItemBase selectedItem )
		{
			if( OnSelectionChanged != null )
			{
				OnSelectionChanged( this, new ItemEventArgs( selectedItem ) );
			}
		}

		/// <summary>
		/// Get/Set which item is currently selected.
		/// </summary>
		public ItemBase Selected
		{
			get { return _Selected; }
			// Selecting an item that is not yet in SelectedItems clears the others first, so this
			// setter leaves a single selection even when MultiSelect is on. An item that is
			// already in the set simply becomes current.
			set
			{
				if( value != _Selected )
				{
					if( value == null )
					{
						// Clear all
						SelectedItems.Clear();
					}
					else
					{
						// Set selected
						if( !SelectedItems.Contains( value ) )
						{
							SelectedItems.Clear();
							SelectedItems.Add( value );
						}
						if( !value.Selected )
						{
							value.Selected = true;
						}
					}
					_Selected = value;
				}
			}
		}

		/// <summary>
		/// Subscribes to OnSelect on top of the base relaying; the handler acts only after base.Add
		/// has made this collection the item's parent.
		/// </summary>
		protected override int Add( ItemBase item )
		{
			item.OnSelect += new ItemSelectHandler( item_OnSelect );
			return base.Add( item );
		}

		private void item_OnSelect( ItemBase item, EventArgs e )
		{
			// Items whose parent is another object are ignored, including items that already had a
			// parent when they were added.
			if( item.Parent != this )
			{
				return;
			}

			// In multi-select mode each item adds or removes only itself. In single mode selecting
			// an item replaces the current selection, and deselecting a member empties the
			// selection.
			if( MultiSelect )
			{
				if( item.Selected )
				{
					if( !SelectedItems.Contains( item ) )
					{
						SelectedItems.Add( item );
					}
				}
				else
				{
					SelectedItems.Remove( item );
				}
			}
			else
			{
				if( item.Selected )
				{
					Selected = item;
				}
				else
				{
					if( SelectedItems.Contains( item ) )
					{
						SelectedItems.Clear();
					}
				}
			}
		}

		/// <summary>
		/// Clears the selection before removing items, so selection-changed is raised while the
		/// items are still members.
		/// </summary>
		public new void Clear()
		{
			Selected = null;
			base.Clear();
		}

		bool _MultiSelect = true;
		readonly public SelectedItemCollection SelectedItems;
		private ItemBase _Selected;

		protected SelectableCollectionBase( bool multiSelect, object parent )
			: base( parent )
		{
			MultiSelect = multiSelect;
			SelectedItems = new SelectedItemCollection( this );
			SelectedItems.OnItemCollectionAdd += new CollectionAddHandler( SelectedItems_OnAdd );
			SelectedItems.OnItemCollectionClear += new CollectionClearHandler( SelectedItems_OnClear );
			SelectedItems.OnItemCollectionRemove += new CollectionRemoveHandler( SelectedItems_OnRemove );
		}

		private void SelectedItems_OnAdd( CollectionBase collection, ItemEventArgs e )
		{
			// CollectionBase re-raises child items' collection events with the child collection as
			// sender, so these handlers act only when SelectedItems itself is the sender.
			if( collection == SelectedItems )
			{
				ItemBase item = e.Item;
				_Selected = item;
				NotifySelectionChanged( item );
			}
		}

		private void SelectedItems_OnClear( CollectionBase collection, EventArgs e )
		{
			if( collection == SelectedItems )
			{
				_Selected = null;
				NotifySelectionChanged( null );
			}
		}

		private void SelectedItems_OnRemove( CollectionBase collection, ItemEventArgs e )
		{
			if( collection == SelectedItems )
			{
				ItemBase item = e.Item;
				if( item.Selected )
				{
					item.Selected = false;
					NotifySelectionChanged( item );
				}
				if( Selected == item )
				{
					// removed from selected items but this will be reselected if multiple
					if( MultiSelect )
					{
						// Falls back to the last remaining selected item: if A, B and C were
						// selected in that order and C was current, removing C makes B current.
						if( SelectedItems.Count > 0 )
						{
							_Selected = SelectedItems[ SelectedItems.Count - 1 ];
						}
						else
						{
							_Selected = null;
						}
						NotifySelectionChanged( item );
					}
					else
					{
						_Selected = null;
						NotifySelectionChanged( item );
					}
				}
			}
		}
	}
}
