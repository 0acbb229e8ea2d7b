/*
 * Tests for the static SoldeTec.Application, its item collections and the host main window's menu.
 * Application keeps its handlers, menu items, documents, tabs, explorers and inspectors between
 * tests, so each ApplicationTests test removes what it hooked up and clears what it filled in a
 * finally block, leaving the next test an empty state. CollectionTests builds its own menus,
 * collections, documents and tabs instead of going through App.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using SoldeTec;
using Xunit;
using App = SoldeTec.Application;

namespace SoldeTec.Tests
{
	// SoldeTec.Application is static: the tests share it and run one at a time.
	[Collection("Application")]
	public class ApplicationTests
	{
		/// <summary>
		/// MainWindow's constructor subscribes to App.DataService.Datasave.OnMenusUpdated, so a
		/// Datasave is put in place before the window is built. Clearing MainMenuItems first is
		/// what lets Single() find exactly the one item this test adds.
		/// </summary>
		[Fact]
		public void MainMenuItemAddedByAnAddInReachesItsHandlerThroughTheHostMenu()
		{
			App.MainMenuItems.Clear();
			App.DataService.Datasave = new RSDBService1.RSDatasave1(null);
			var window = new RSHost.MainWindow();
			var clicks = new List<Tuple<MainMenuItem, object>>();
			MainMenuItemClickHandler handler = (item, source) => clicks.Add(Tuple.Create(item, source));
			App.MainMenuItems.OnClick += handler;
			try
			{
				// The Add raises OnItemCollectionAdd, which the window handles by rebuilding
				// AddInsMenu from MainMenuItems.
				App.MainMenuItems.Add(new MainMenuItem("DeadAddresses", "icon", "tag", this));
				var shown = window.AddInsMenu.DropDownItems.Cast<ToolStripItem>().Single();
				Assert.Equal("DeadAddresses", shown.Text);
				// The window's menu entry calls chosen.Click(this), so the test expects the click
				// to arrive with the window as its source.
				shown.PerformClick();
				Assert.Equal("DeadAddresses", clicks.Single().Item1.Name);
				Assert.Same(window, clicks.Single().Item2);
			}
			finally
			{
				App.MainMenuItems.OnClick -= handler;
				App.MainMenuItems.Clear();
				window.Dispose();
			}
		}

		/// <summary>
		/// Checks that each Active property returns the member whose Selected was set, and that it
		/// becomes null once that member is deselected.
		/// </summary>
		[Fact]
		public void ActiveDocumentTabExplorerAndInspectorFollowSelection()
		{
			var doc = App.Documents.New("Contract", "Contracts2", "1");
			App.Documents.Add(doc);
			var tab = App.Tabs.New("Contract", doc);
			App.Tabs.Add(tab);
			var explorer = App.Explorers.New("Contacts", null, null);
			App.Explorers.Add(explorer);
			var inspector = App.Inspectors.New("Contact", null, null);
			App.Inspectors.Add(inspector);
			try
			{
				doc.Selected = true;
				tab.Selected = true;
				explorer.Selected = true;
				inspector.Selected = true;
				Assert.Same(doc, App.ActiveDocument);
				Assert.Same(tab, App.ActiveTab);
				Assert.Same(explorer, App.ActiveExplorer);
				Assert.Same(inspector, App.ActiveInspector);

				doc.Selected = false;
				Assert.Null(App.ActiveDocument);
			}
			finally
			{
				App.Documents.Clear();
				App.Tabs.Clear();
				App.Explorers.Clear();
				App.Inspectors.Clear();
			}
		}

		/// <summary>
		/// Of the four item args, only the first has both a type and an id. The other three lack
		/// one (a null type, an empty type or a null id), so the test expects just "open 7" and
		/// "delete 7" from them.
		/// </summary>
		[Fact]
		public void EventsReachTheirHandlersAndOpenDeleteIgnoreAnItemWithoutIdOrType()
		{
			var seen = new List<string>();
			App.ItemEventHandler opened = (object s, ref RSItemArgs e) => seen.Add("open " + e.ItemId);
			App.ItemEventHandler deleted = (object s, ref RSItemArgs e) => seen.Add("delete " + e.ItemId);
			App.StringEventHandler status = (s, e) => seen.Add("status " + e.Data);
			EventHandler created = (s, e) => seen.Add("new");
			App.OnOpen += opened;
			App.OnDelete += deleted;
			App.OnShowStatus += status;
			App.OnNew += created;
			try
			{
				foreach (var args in new[] { new RSItemArgs("n", "Contact", "7", 1), new RSItemArgs("n", null, "8", 1), new RSItemArgs("n", "", "9", 1), new RSItemArgs("n", "Contact", null, 1) })
				{
					// A foreach variable cannot be passed by ref, so each arg is copied into a
					// local first.
					var e = args;
					App.Open(this, ref e);
					App.Delete(this, ref e);
				}
				App.ShowStatus(this, "Ready");
				App.New(this, EventArgs.Empty);
				// With no add-in listening, the host's reminder and saved-item calls reach no one.
				var saved = new RSItemArgs("n", "Contact", "7", 1);
				App.SetReminder(this, ref saved);
				App.ItemSaved(this, ref saved);
				Assert.Equal(new[] { "open 7", "delete 7", "status Ready", "new" }, seen);
			}
			finally
			{
				App.OnOpen -= opened;
				App.OnDelete -= deleted;
				App.OnShowStatus -= status;
				App.OnNew -= created;
			}
		}

		/// <summary>
		/// Two tabs, one of them dirty: the first Close is expected to remove the clean tab, keep
		/// the dirty one and raise no OnClose. Once the dirty flag is cleared, a second Close is
		/// expected to empty Tabs and raise OnClose once.
		/// </summary>
		[Fact]
		public void CloseClosesEachTabAndStopsAtADirtyOne()
		{
			int closed = 0;
			EventHandler onClose = (s, e) => closed++;
			App.OnClose += onClose;
			var clean = App.Tabs.New("Clean", App.Documents.New("Clean", "Contracts2", "1"));
			var dirty = App.Tabs.New("Dirty", App.Documents.New("Dirty", "Contracts2", "2"));
			try
			{
				App.Tabs.Add(clean);
				App.Tabs.Add(dirty);
				dirty.IsDirty = true;
				// Close runs on a worker task with a five-second wait, so a Close that never
				// returns fails the assert instead of hanging the test run.
				Assert.True(Task.Run(() => App.Close()).Wait(5000));
				Assert.Equal(new[] { dirty }, App.Tabs.Cast<Tab>());
				Assert.Equal(0, closed);
				dirty.IsDirty = false;
				Assert.True(Task.Run(() => App.Close()).Wait(5000));
				Assert.Empty(App.Tabs);
				Assert.Equal(1, closed);
			}
			finally
			{
				App.OnClose -= onClose;
				App.Tabs.Clear();
			}
		}

		/// <summary>
		/// The same args are saved twice. The first call, with no active document, is expected not
		/// to reach OnSave. The second, after the document is added and made active, is expected to
		/// reach it once.
		/// </summary>
		[Fact]
		public void SaveReachesItsHandlerOnlyWithAnActiveDocument()
		{
			int saves = 0;
			App.ItemEventHandler saved = (object s, ref RSItemArgs e) => saves++;
			App.OnSave += saved;
			var doc = App.Documents.New("Contract", "Contracts2", "1");
			try
			{
				var e = new RSItemArgs("n", "Contracts2", "1", 0);
				App.Save(this, ref e);
				Assert.Equal(0, saves);
				App.Documents.Add(doc);
				App.ActiveDocument = doc;
				App.Save(this, ref e);
				Assert.Equal(1, saves);
			}
			finally
			{
				App.OnSave -= saved;
				App.Documents.Clear();
			}
		}
	}

	/// <summary>
	/// This class has no Collection attribute, so xUnit may run it alongside ApplicationTests. It
	/// therefore works only on instances it creates itself.
	/// </summary>
	public class CollectionTests
	{
		[Fact]
		public void AddRemoveAndClearEventsReachAListeningMenu()
		{
			var menu = new Menu("Main", "", null, null);
			var seen = new List<string>();
			menu.OnCollectionAdd += (c, e) => seen.Add("add " + ((MenuItem)e.Item).Name);
			menu.OnCollectionRemove += (c, e) => seen.Add("remove " + ((MenuItem)e.Item).Name);
			menu.OnCollectionClear += (c, e) => seen.Add("clear");
			var first = new MenuItem("first", "First", "", null, null);
			menu.Items.Add(first);
			menu.Items.Add(new MenuItem("second", "Second", "", null, null));
			menu.Items.Remove(first);
			menu.Items.Clear();
			// Clear is expected to raise a remove for each item still in the menu, here only
			// "second", before the single clear event.
			Assert.Equal(new[] { "add first", "add second", "remove first", "remove second", "clear" }, seen);
		}

		[Fact]
		public void MenuItemClickReachesTheMenu()
		{
			var menu = new Menu("Main", "", null, null);
			var item = new MenuItem("print", "Print", "", null, null);
			menu.Items.Add(item);
			MenuItem clicked = null;
			menu.OnClick += (i, source) => clicked = i;
			// The item reaches the menu's OnClick only because it was added to menu.Items above.
			item.Click(this);
			Assert.Same(item, clicked);
		}

		/// <summary>
		/// In the single-select collection, selecting b is expected to leave only b selected. In
		/// the multi-select collection both stay selected, and deselecting d leaves c as Selected.
		/// </summary>
		[Fact]
		public void SingleSelectKeepsOneItemAndMultiSelectKeepsMany()
		{
			var single = new DocumentCollection(null);
			var a = single.New("a", "t", "1");
			var b = single.New("b", "t", "2");
			single.Add(a);
			single.Add(b);
			a.Selected = true;
			b.Selected = true;
			Assert.Same(b, single.Selected);
			Assert.Equal(1, single.SelectedItems.Count);

			var multi = new DocumentCollection(null) { MultiSelect = true };
			var c = multi.New("c", "t", "3");
			var d = multi.New("d", "t", "4");
			multi.Add(c);
			multi.Add(d);
			c.Selected = true;
			d.Selected = true;
			Assert.Equal(2, multi.SelectedItems.Count);
			d.Selected = false;
			Assert.Equal(1, multi.SelectedItems.Count);
			Assert.Same(c, multi.Selected);
		}

		[Fact]
		public void AnItemOutsideTheCollectionNeverBecomesSelected()
		{
			var documents = new DocumentCollection(null);
			var inside = documents.New("in", "t", "1");
			documents.Add(inside);
			inside.Selected = true;
			// New creates the item without adding it, so setting its Selected is expected to leave
			// the collection's selection on inside.
			var outside = documents.New("out", "t", "2");
			outside.Selected = true;
			Assert.Same(inside, documents.Selected);
			Assert.False(documents.SelectedItems.Contains(outside));
		}

		/// <summary>
		/// The tab wraps doc: doc's name, dirty flag, change notice and Show are expected to show
		/// up on the tab.
		/// </summary>
		[Fact]
		public void TabFollowsItsDocumentsChanges()
		{
			var doc = new Document("Old", "t", "1", null);
			var tab = new Tab("Old", doc);
			tab.IsDirty = false;
			string change = null;
			bool shown = false;
			tab.OnChange += (i, s) => change = s.Data;
			tab.OnShow += (i, e) => shown = true;
			doc.Name = "New";
			doc.IsDirty = true;
			doc.NotifyChange(ItemBase.NOTIFICATION_PROPERTY_CHANGE);
			doc.Show();
			Assert.Equal("New", tab.Name);
			Assert.True(tab.IsDirty);
			Assert.Equal(ItemBase.NOTIFICATION_PROPERTY_CHANGE, change);
			Assert.True(shown);

			var query = new DialogResultArgs();
			// doc is still dirty from above, and QueryClose is expected to come back with Cancel
			// set.
			doc.QueryClose(this, ref query);
			Assert.True(query.Cancel);
		}
	}
}
