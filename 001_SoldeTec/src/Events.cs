using System;
using System.Collections;

namespace SoldeTec {
	// Main menu item click event
	// item - Item on which the click occurred
	// source - Source of the click
	public delegate void MainMenuItemClickHandler(MainMenuItem item, object source);

	// Menu item click event
	// item - Item on which the click occurred
	// source - Source of the click
	public delegate void MenuItemClickHandler(MenuItem item, object source);

	// Add collection item event
	// collection - The collection where the item is added
	// e - Event parameters containing the item
	public delegate void CollectionAddHandler(CollectionBase collection, ItemEventArgs e);
	
	// Clear collection event
	// collection - The collection being cleared
	// e - Event parameters
	public delegate void CollectionClearHandler(CollectionBase collection, System.EventArgs e);

	// Remove collection item event
	// collection - The collection from which the item is removed
	// e - Event parameters containing the item
	public delegate void CollectionRemoveHandler(CollectionBase collection, ItemEventArgs e);

	// Query close item event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemQueryCloseHandler(ItemBase item, ref DialogResultArgs e);
	
	// Close item event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemCloseHandler(ItemBase item, System.EventArgs e);
	
	// Show item event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemShowHandler(ItemBase item, System.EventArgs e);

	// Select item event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemSelectHandler(ItemBase item, System.EventArgs e);

	// Detach item event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemDetachHandler(ItemBase item, System.EventArgs e);

	// Item begin update event
	// item - Item that performs the operation
	// s - Kind of change
	public delegate void ItemBeginUpdateHandler(ItemBase item, StringArgs s);

	// Item change event
	// item - Item that performs the operation
	// s - Kind of change
	public delegate void ItemChangeHandler(ItemBase item, StringArgs s);

	// Item end update event
	// item - Item that performs the operation
	// e - Event parameters
	public delegate void ItemEndUpdateHandler(ItemBase item, System.EventArgs e);

	// Selection change event
	// collection - The collection that changes
	// e - Event parameters containing the item
	public delegate void SelectionChangeHandler(CollectionBase collection, ItemEventArgs e);

	// Toolbar item click event
	// item - Item on which the click occurred
	// source - Source of the click
	public delegate void ToolBarItemClickHandler(ToolBarItem item, object source);
}
