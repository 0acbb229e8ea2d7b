/*
 * Keeps an ordered list of ItemBase objects and relays each item's events through the collection's
 * own events, so one subscriber on the collection hears every member. Add subscribes to all twelve
 * of an item's events, sets its parent when it has none, marks the collection dirty and raises the
 * add event. Remove raises the remove event and then unsubscribes, and Clear applies Remove to
 * every item. An item that listens to its own child collection re-raises several of these events,
 * so a notification can climb from level to level of the tree. The parent is held weakly and reads
 * as null once it has been collected.
 */
using System;
using System.Collections;

namespace SoldeTec
{
	public abstract class CollectionBase : System.Collections.CollectionBase
	{
		#region "CollectionBase Structure"
		public event ItemChangeHandler OnItemChange;
		public event ItemDetachHandler OnItemDetach;
		public event ItemShowHandler OnItemShow;
		public event ItemSelectHandler OnItemSelect;
		public event ItemBeginUpdateHandler OnItemBeginUpdate;
		public event ItemEndUpdateHandler OnItemEndUpdate;
		public event ItemCloseHandler OnItemClose;
		public event ItemQueryCloseHandler OnItemQueryClose;
		public event CollectionAddHandler OnItemCollectionAdd;
		public event CollectionRemoveHandler OnItemCollectionRemove;
		public event CollectionClearHandler OnItemCollectionClear;
		public event SelectionChangeHandler OnItemCollectionSelectionChanged;
		/// <summary>
		/// Stored as a WeakReference so the collection does not keep its owner alive; the getter
		/// returns null once the owner has been collected or when null was passed.
		/// </summary>
		public object Parent
		{
			get { return (_Parent.IsAlive ? _Parent.Target : null); }
			set { _Parent = new WeakReference(value); }
		}
		/// <summary>
		/// Add and Remove set this to true; nothing in this class resets it to false.
		/// </summary>
		public bool IsDirty
		{
			get { return _IsDirty; }
			set { _IsDirty = value; }
		}
		#endregion
		
		#region "Private variables"
		bool _IsDirty = false;
		WeakReference _Parent = null;
		#endregion

		#region "Constructor"
		protected CollectionBase( object parent )
		{
			Parent = parent;
		}
		#endregion
		
		#region "Collection Methods"

		/// <summary>
		/// Subscribes before inserting so the item's events are relayed as soon as it is in the
		/// list. An item that already has a parent keeps it, and SelectableCollectionBase then
		/// ignores that item's selection. Returns the index reported by List.Add, and the add event
		/// fires after insertion so handlers find the item in the list.
		/// </summary>
		protected virtual int Add( ItemBase item )
		{
			ListenChildItem( item );
			if( item.Parent == null )
			{
				item.Parent = this;
			}
			IsDirty = true;
			int result = List.Add( item );
			if( OnItemCollectionAdd != null )
			{
				OnItemCollectionAdd( this, new ItemEventArgs( item ) );
			}
			return result;
		}

		/// <summary>
		/// An item not in the list is ignored, so removing it twice raises only one event. The
		/// remove event fires after the item has left the list but while its handlers are still
		/// attached; unsubscribing comes last.
		/// </summary>
		public virtual void Remove( ItemBase item )
		{
			if( List.Contains( item ) )
			{
				IsDirty = true;
				List.Remove( item );
				if( OnItemCollectionRemove != null )
				{
					OnItemCollectionRemove( this, new ItemEventArgs( item ) );
				}
				UnsubscribeChildItem( item );
			}
		}

		/// <summary>
		/// Override so that events are emitted as each item is removed individually. 
		/// </summary>
		public new void Clear()
		{
			// Takes the last item each time, so three items are removed at index 2, then 1, then
			// 0, and the single clear event follows. Because this method hides the base Clear
			// rather than overriding it, a call through a System.Collections.CollectionBase
			// reference runs the base version and raises none of these events.
			while( List.Count > 0 )
			{
				ItemBase item = this[ List.Count - 1 ];
				Remove( item );
			}
			if( OnItemCollectionClear != null )
			{
				OnItemCollectionClear( this, EventArgs.Empty );
			}
		}

		public bool Contains( ItemBase item )
		{
			return List.Contains( item );
		}

		/// <summary>
		/// Setting through the indexer replaces an entry without subscribing to the new item,
		/// raising events or marking the collection dirty.
		/// </summary>
		protected ItemBase this[ int index ]
		{
			get { return (ItemBase)List[ index ]; }
			set { List[ index ] = value; }
		}

		/// <summary>
		/// Gives other code in the same assembly read access to the protected indexer.
		/// </summary>
		internal ItemBase ItemAt( int index )
		{
			return this[ index ];
		}

		public int IndexOf( ItemBase item )
		{
			return List.IndexOf( item );
		}

		/// <summary>
		/// Appends this collection's items from index to the end onto col's inner list; with five
		/// items and index 2, items 2, 3 and 4 are appended, and an index equal to Count appends
		/// nothing. Going through InnerList skips col's Add, so the copied items are not subscribed
		/// to, not re-parented and raise no add event.
		/// </summary>
		public void CopyTo( CollectionBase col, int index )
		{
			ItemBase[] items = new ItemBase[ this.Count - index ];
			this.InnerList.CopyTo( index, items, 0, items.Length );
			col.InnerList.AddRange( items );
		}
		#endregion

		#region "Private Methods"
		private void item_OnShow( ItemBase item, EventArgs e )
		{
			if( OnItemShow != null )
			{
				OnItemShow( item, e );
			}
		}

		private void item_OnChange( ItemBase item, StringArgs s )
		{
			if( OnItemChange != null )
			{
				OnItemChange( item, s );
			}
		}

		private void item_OnDetach( ItemBase item, EventArgs e )
		{
			if( OnItemDetach != null )
			{
				OnItemDetach( item, e );
			}
		}

		/// <summary>
		/// Each handler re-raises the event with the original sender and arguments, so subscribers
		/// see the item or child collection that started it rather than this collection.
		/// </summary>
		protected void ListenChildItem( ItemBase item )
		{
			item.OnChange += new ItemChangeHandler( item_OnChange );
			item.OnDetach += new ItemDetachHandler( item_OnDetach );
			item.OnSelect += new ItemSelectHandler( item_OnSelect );
			item.OnShow += new ItemShowHandler( item_OnShow );
			item.OnBeginUpdate += new ItemBeginUpdateHandler( item_OnBeginUpdate );
			item.OnEndUpdate += new ItemEndUpdateHandler( item_OnEndUpdate );
			item.OnCollectionAdd += new CollectionAddHandler( item_OnCollectionAdd );
			item.OnCollectionClear += new CollectionClearHandler( item_OnCollectionClear );
			item.OnCollectionRemove += new CollectionRemoveHandler( item_OnCollectionRemove );
			item.OnSelectionChanged += new SelectionChangeHandler( item_OnSelectionChanged );
			item.OnClose += new ItemCloseHandler( item_OnClose );
			item.OnQueryClose += new ItemQueryCloseHandler( item_OnQueryClose );
		}

		/// <summary>
		/// A newly built delegate removes the matching subscription because delegates compare equal
		/// by target and method; each line undoes the matching line in ListenChildItem.
		/// </summary>
		protected void UnsubscribeChildItem( ItemBase item )
		{
			item.OnChange -= new ItemChangeHandler( item_OnChange );
			item.OnDetach -= new ItemDetachHandler( item_OnDetach );
			item.OnSelect -= new ItemSelectHandler( item_OnSelect );
			item.OnShow -= new ItemShowHandler( item_OnShow );
			item.OnBeginUpdate -= new ItemBeginUpdateHandler( item_OnBeginUpdate );
			item.OnEndUpdate -= new ItemEndUpdateHandler( item_OnEndUpdate );
			item.OnCollectionAdd -= new CollectionAddHandler( item_OnCollectionAdd );
			item.OnCollectionClear -= new CollectionClearHandler( item_OnCollectionClear );
			item.OnCollectionRemove -= new CollectionRemoveHandler( item_OnCollectionRemove );
			item.OnSelectionChanged -= new SelectionChangeHandler( item_OnSelectionChanged );
			item.OnClose -= new ItemCloseHandler( item_OnClose );
			item.OnQueryClose -= new ItemQueryCloseHandler( item_OnQueryClose );
		}

		private void item_OnSelect( ItemBase item, EventArgs e )
		{
			if( OnItemSelect != null )
			{
				OnItemSelect( item, e );
			}
		}

		private void item_OnCollectionAdd( CollectionBase collection, ItemEventArgs item )
		{
			if( OnItemCollectionAdd != null )
			{
				OnItemCollectionAdd( collection, item );
			}
		}

		private void item_OnCollectionClear( CollectionBase collection, EventArgs e )
		{
			if( OnItemCollectionClear != null )
			{
				OnItemCollectionClear( collection, e );
			}
		}

		private void item_OnCollectionRemove( CollectionBase collection, ItemEventArgs item )
		{
			if( OnItemCollectionRemove != null )
			{
				OnItemCollectionRemove( collection, item );
			}
		}

		private void item_OnSelectionChanged( CollectionBase collection, ItemEventArgs item )
		{
			if( OnItemCollectionSelectionChanged != null )
			{
				OnItemCollectionSelectionChanged( collection, item );
			}
		}

		private void item_OnBeginUpdate( ItemBase item, StringArgs e )
		{
			if( OnItemBeginUpdate != null )
			{
				OnItemBeginUpdate( item, e );
			}
		}

		private void item_OnEndUpdate( ItemBase item, EventArgs e )
		{
			if( OnItemEndUpdate != null )
			{
				OnItemEndUpdate( item, e );
			}
		}

		private void item_OnClose( ItemBase item, EventArgs e )
		{
			if( OnItemClose != null )
			{
				OnItemClose( item, e );
			}
		}

		/// <summary>
		/// e is passed by ref, so whatever the handlers leave in it, including a replaced instance,
		/// reaches the item that raised the query.
		/// </summary>
		private void item_OnQueryClose( ItemBase item, ref DialogResultArgs e )
		{
			if( OnItemQueryClose != null )
			{
				OnItemQueryClose( item, ref e );
			}
		}
		#endregion
	}
}
