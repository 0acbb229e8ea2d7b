/*
 * Base for the items in the tree. It holds visible, enabled, selected and dirty flags and a weakly
 * held parent, and it announces changes through events that a containing CollectionBase relays.
 * The Notify methods, Show, Close, QueryClose, BeginUpdate and EndUpdate raise those events with
 * the item as sender. An item that owns a child collection calls ListenCollection to re-raise that
 * collection's add, remove, clear, change, detach, show and selection events as its own, so
 * notifications pass upward. Tab is an item bound to one Document: it mirrors the document's name
 * and dirty state and refuses to close while dirty.
 */
using System;

namespace SoldeTec
{
	public abstract class ItemBase : IDisposable
	{
		#region "Item Structure"
		public virtual event ItemBeginUpdateHandler OnBeginUpdate;
		public virtual event ItemEndUpdateHandler OnEndUpdate;
		public virtual event ItemSelectHandler OnSelect;
		public virtual event ItemChangeHandler OnChange;
		public virtual event ItemDetachHandler OnDetach;
		public virtual event ItemShowHandler OnShow;
		public virtual event ItemCloseHandler OnClose;
		public virtual event ItemQueryCloseHandler OnQueryClose;
		/// <summary>
		/// Only a change to true calls Show, which raises OnShow. Setting false clears the flag
		/// without an event, and assigning the current value does nothing.
		/// </summary>
		public bool Visible
		{
			get { return _Visible; }
			set
			{
				if( _Visible != value )
				{
					_Visible = value;
					if( value )
					{
						Show();
					}
				}
			}
		}
		public bool Enabled
		{
			get { return _Enabled; }
			set { _Enabled = value; }
		}
		public object Parent
		{
			get { return (_Parent.IsAlive ? _Parent.Target : null); }
			set { _Parent = new WeakReference( value ); }
		}
		public virtual bool IsDirty
		{
			get { return _IsDirty; }
			set { _IsDirty = value; }
		}
		/// <summary>
		/// OnSelect fires only when the value actually changes; SelectableCollectionBase's handler
		/// reads Selected afterwards to decide whether to add the item to its selection or remove
		/// it.
		/// </summary>
		public virtual bool Selected
		{
			get { return _Selected; }
			set
			{
				bool old = _Selected;
				_Selected = value;
				if( _Selected != old )
				{
					NotifySelect();
				}
			}
		}
		#endregion

		#region "Public Methods"
		/// <summary>
		/// Raises OnShow even when the item is already visible, so a repeated call announces the
		/// item again.
		/// </summary>
		public virtual void Show()
		{
			if( !_Visible )
			{
				_Visible = true;
			}
			NotifyShow( this, EventArgs.Empty );
		}

		/// <summary>
		/// Only raises OnDetach; no handlers are detached and no fields are released here.
		/// </summary>
		public virtual void Dispose()
		{
			NotifyDetach();
		}

		public virtual void Close()
		{
			NotifyClose( this, EventArgs.Empty );
		}

		/// <summary>
		/// The source argument is not used. e travels by ref, so a handler can set Cancel and the
		/// caller reads it after the call returns.
		/// </summary>
		public virtual void QueryClose( object source, ref DialogResultArgs e )
		{
			NotifyQueryClose( this, ref e );
		}

		protected virtual void NotifyClose( ItemBase item, EventArgs e )
		{
			if( OnClose != null )
			{
				OnClose( item, e );
			}
		}

		protected virtual void NotifyQueryClose( ItemBase item, ref DialogResultArgs e )
		{
			if( OnQueryClose != null )
			{
				OnQueryClose( item, ref e );
			}
		}

		protected virtual void NotifySelect( ItemBase item, EventArgs e )
		{
			if( OnSelect != null )
			{
				OnSelect( item, e );
			}
		}

		/// <summary>
		/// Lets other code raise OnSelect without changing Selected.
		/// </summary>
		public virtual void NotifySelect()
		{
			NotifySelect( this, EventArgs.Empty );
		}

		/// <summary>
		/// changeType becomes the text of the StringArgs that handlers receive; Tab passes
		/// NOTIFICATION_PROPERTY_CHANGE.
		/// </summary>
		public virtual void NotifyChange( string changeType )
		{
			NotifyChange( this, new StringArgs( changeType ) );
		}

		protected virtual void NotifyChange( ItemBase item, StringArgs s )
		{
			if( OnChange != null )
			{
				OnChange( item, s );
			}
		}

		public virtual void NotifyDetach()
		{
			NotifyDetach( this, EventArgs.Empty );
		}

		protected virtual void NotifyDetach( ItemBase item, EventArgs e )
		{
			if( OnDetach != null )
			{
				OnDetach( item, e );
			}
		}

		protected virtual void NotifyShow()
		{
			NotifyShow( this, EventArgs.Empty );
		}

		protected virtual void NotifyShow( ItemBase item, EventArgs e )
		{
			if( OnShow != null )
			{
				OnShow( this, e );
			}
		}

		/// <summary>
		/// BeginUpdate and EndUpdate only raise their events and keep no nesting count, so pairing
		/// them is left to the caller.
		/// </summary>
		public virtual void BeginUpdate( string name )
		{
			if( OnBeginUpdate != null )
			{
				OnBeginUpdate( this, new StringArgs( name ) );
			}
		}

		public virtual void EndUpdate()
		{
			if( OnEndUpdate != null )
			{
				OnEndUpdate( this, EventArgs.Empty );
			}
		}
		#endregion

		#region "Private Methods"
		private void item_OnBeginUpdate( ItemBase item, StringArgs s )
		{
			if( OnBeginUpdate != null )
			{
				OnBeginUpdate( item, s );
			}
		}

		private void item_OnEndUpdate( ItemBase item, EventArgs e )
		{
			if( OnEndUpdate != null )
			{
				OnEndUpdate( item, e );
			}
		}

		private void item_OnClose( ItemBase item, EventArgs e )
		{
			if( OnClose != null )
			{
				OnClose( item, e );
			}
		}

		private void item_OnQueryClose( ItemBase item, ref DialogResultArgs e )
		{
			if( OnQueryClose != null )
			{
				OnQueryClose( item, ref e );
			}
		}
		#endregion

		#region "Private Variables"
		bool _Visible = true;
		bool _Enabled = true;
		bool _Selected = false;
		bool _IsDirty = false;
		WeakReference _Parent = null;
		/// <summary>
		/// Change type that Tab reports when its current document changes.
		/// </summary>
		public const string NOTIFICATION_PROPERTY_CHANGE = "Property Change";
		#endregion

		#region "constructor"
		/// <summary>
		/// A null parent is allowed; Parent then reads as null.
		/// </summary>
		protected ItemBase( object parent )
		{
			Parent = parent;
		}
		#endregion

		#region "Collection"
		public event CollectionAddHandler OnCollectionAdd;
		public event CollectionRemoveHandler OnCollectionRemove;
		public event CollectionClearHandler OnCollectionClear;
		public event SelectionChangeHandler OnSelectionChanged;

		/// <summary>
		/// Subscribes to seven of the collection's events and re-raises each one as this item's
		/// matching event with the original sender, so whoever listens to this item hears what
		/// happens in the collection below it. Begin-update, end-update, select, close and
		/// query-close events are not forwarded here.
		/// </summary>
		protected void ListenCollection( CollectionBase collection )
		{
			collection.OnItemCollectionAdd += new CollectionAddHandler( collection_OnAdd );
			collection.OnItemChange += new ItemChangeHandler( collection_OnChange );
			collection.OnItemCollectionClear += new CollectionClearHandler( collection_OnClear );
			collection.OnItemDetach += new ItemDetachHandler( collection_OnDetach );
			collection.OnItemCollectionRemove += new CollectionRemoveHandler( collection_OnRemove );
			collection.OnItemShow += new ItemShowHandler( collection_OnShow );
			collection.OnItemCollectionSelectionChanged += new SelectionChangeHandler(collection_OnSelectionChanged);
		}

		/// <summary>
		/// Undoes ListenCollection for the same collection; the new delegates match the old ones
		/// because delegates compare equal by target and method.
		/// </summary>
		protected void UnsubscribeCollection( CollectionBase collection )
		{
			collection.OnItemCollectionAdd -= new CollectionAddHandler( collection_OnAdd );
			collection.OnItemChange -= new ItemChangeHandler( collection_OnChange );
			collection.OnItemCollectionClear -= new CollectionClearHandler( collection_OnClear );
			collection.OnItemDetach -= new ItemDetachHandler( collection_OnDetach );
			collection.OnItemCollectionRemove -= new CollectionRemoveHandler( collection_OnRemove );
			collection.OnItemShow -= new ItemShowHandler( collection_OnShow );
			collection.OnItemCollectionSelectionChanged-= new SelectionChangeHandler(collection_OnSelectionChanged);
		}

		/// <summary>
		/// Chosen only when the argument's static type is SelectableCollectionBase. It also
		/// subscribes to that collection's own OnSelectionChanged, so that collection's selection
		/// changes reach OnSelectionChanged here alongside those relayed from deeper items.
		/// </summary>
		protected void ListenCollection( SelectableCollectionBase collection )
		{
			ListenCollection( (CollectionBase)collection );
			collection.OnSelectionChanged += new SelectionChangeHandler(collection_OnSelectionChanged);
		}

		private void collection_OnAdd( CollectionBase collection, ItemEventArgs e )
		{
			if( OnCollectionAdd != null )
			{
				OnCollectionAdd( collection, e );
			}
		}

		private void collection_OnChange( ItemBase item, StringArgs s )
		{
			if( OnChange != null )
			{
				OnChange( item, s );
			}
		}

		private void collection_OnClear( CollectionBase collection, EventArgs e )
		{
			if( OnCollectionClear != null )
			{
				OnCollectionClear( collection, e );
			}
		}

		private void collection_OnDetach( ItemBase item, EventArgs e )
		{
			if( OnDetach != null )
			{
				OnDetach( item, e );
			}
		}

		private void collection_OnRemove( CollectionBase collection, ItemEventArgs e )
		{
			if( OnCollectionRemove != null )
			{
				OnCollectionRemove( collection, e );
			}
		}

		private void collection_OnShow( ItemBase item, EventArgs e )
		{
			if( OnShow != null )
			{
				OnShow( item, e );
			}
		}

		private void collection_OnSelectionChanged( CollectionBase collection, ItemEventArgs e )
		{
			if( OnSelectionChanged != null )
			{
				OnSelectionChanged( collection, e );
			}
		}
		#endregion
	}

	/// <summary>
	/// Wraps one Document and keeps its own Name and IsDirty in step with it; the constructor
	/// passes a null parent.
	/// </summary>
	public class Tab : ItemBase
	{
		string _Name;
		Document _Document;
		object _TabPage;

		/// <summary>
		/// Moves the three handlers from the old document to the new one, so events from the
		/// replaced document stop updating this tab, and then marks the tab dirty.
		/// </summary>
		public Document Document
		{
			get { return _Document; }
			set
			{
				_Document.OnChange -= new ItemChangeHandler( Document_OnChange );
				_Document.OnShow -= new ItemShowHandler( Document_OnShow );
				_Document.OnQueryClose -= new ItemQueryCloseHandler(Document_OnQueryClose);
				_Document = value;
				_Document.OnChange += new ItemChangeHandler( Document_OnChange );
				_Document.OnShow += new ItemShowHandler( Document_OnShow );
				_Document.OnQueryClose += new ItemQueryCloseHandler(Document_OnQueryClose);
				IsDirty = true;
			}
		}

		public object TabPage
		{
			get { return _TabPage; }
			set
			{
				_TabPage = value;
			}
		}

		public string Name
		{
			get { return _Name; }
			set
			{
				_Name = value;
				IsDirty = true;
			}
		}

		/// <summary>
		/// Subscribes to the initial document's change, show and query-close events; the Document
		/// setter moves these later.
		/// </summary>
		public Tab( string name, Document Document )
			: base( null )
		{
			_Name = name;
			_Document = Document;
			_Document.OnChange += new ItemChangeHandler( Document_OnChange );
			_Document.OnShow += new ItemShowHandler( Document_OnShow );
			_Document.OnQueryClose += new ItemQueryCloseHandler(Document_OnQueryClose);
		}

		/// <summary>
		/// The sender check matters because ItemBase re-raises a child collection's OnChange with
		/// the originating child as sender, so an event arriving here can name another item. Only a
		/// change to the document itself copies its name and dirty flag and is announced as a
		/// property change.
		/// </summary>
		private void Document_OnChange( ItemBase item, StringArgs s )
		{
			if( item is Document )
			{
				if( item == _Document )
				{
					_Name = _Document.Name;
					IsDirty = _Document.IsDirty;
					NotifyChange( NOTIFICATION_PROPERTY_CHANGE );
				}
			}
		}

		private void Document_OnShow( ItemBase item, EventArgs e )
		{
			if( item is Document )
			{
				if( item == _Document )
				{
					NotifyShow();
				}
			}
		}

		/// <summary>
		/// Cancels closing while the tab is dirty and allows it otherwise. The flag tested is the
		/// tab's own, last copied from the document on a change or set by the Name and Document
		/// setters.
		/// </summary>
		private void Document_OnQueryClose(ItemBase item, ref DialogResultArgs e)
		{
			if(IsDirty)
			{
				e.Cancel = true;
			}
			else
			{
				e.Cancel = false;
			}
		}
	}
}
