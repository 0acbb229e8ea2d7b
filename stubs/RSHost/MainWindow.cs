// The host stand-in's main window: a menu of Application.MainMenuItems, the contacts list and the
// file store window (contacts and files are dragged from them onto the add-ins), Refresh (F5) of the
// started add-in and a status bar that shows Application.ShowStatus.
using System;
using System.Windows.Forms;

namespace RSHost
{
	public class MainWindow : Form, IMessageFilter
	{
		public readonly ToolStripMenuItem AddInsMenu = new ToolStripMenuItem("Add-ins");
		public readonly ToolStripStatusLabel Status = new ToolStripStatusLabel();
		/// <summary>The add-in started from the command line.</summary>
		public object AddIn;

		public MainWindow()
		{
			Text = "RSHost";
			Width = 800;
			Height = 120;
			var menu = new MenuStrip();
			menu.Items.Add(AddInsMenu);
			menu.Items.Add("Contacts", null, (s, e) => new ContactsExplorer().Show(this));
			menu.Items.Add("Files", null, (s, e) => new FileStoreWindow(((HostSettings)SoldeTec.Application.Settings).FileStore).Show(this));
			menu.Items.Add("Refresh", null, (s, e) => RefreshAddIn());
			var statusBar = new StatusStrip();
			statusBar.Items.Add(Status);
			Controls.Add(menu);
			Controls.Add(statusBar);
			MainMenuStrip = menu;
			SoldeTec.Application.OnShowStatus += ShowStatus;
			SoldeTec.Application.MainMenuItems.OnItemCollectionAdd += MenuChanged;
			SoldeTec.Application.MainMenuItems.OnItemCollectionRemove += MenuChanged;
			SoldeTec.Application.DataService.Datasave.OnMenusUpdated += MenusUpdated;
			ShowMenu();
			System.Windows.Forms.Application.AddMessageFilter(this);
		}

		/// <summary>F5 in any window of the host, the add-in's among them, is Refresh.</summary>
		public bool PreFilterMessage(ref Message m)
		{
			const int WM_KEYDOWN = 0x100;
			if (m.Msg != WM_KEYDOWN || (Keys)(int)m.WParam != Keys.F5)
				return false;
			RefreshAddIn();
			return true;
		}

		/// <summary>Calls the started add-in's public RefreshData, where it has one.</summary>
		void RefreshAddIn()
		{
			var refresh = AddIn == null ? null : AddIn.GetType().GetMethod("RefreshData", Type.EmptyTypes);
			if (refresh != null)
				refresh.Invoke(AddIn, null);
		}

		void ShowStatus(object source, SoldeTec.StringArgs e)
		{
			Status.Text = e.Data;
		}

		void MenuChanged(SoldeTec.CollectionBase collection, SoldeTec.ItemEventArgs e)
		{
			ShowMenu();
		}

		void MenusUpdated(object sender, EventArgs e)
		{
			ShowMenu();
		}

		/// <summary>Lists the main menu items; choosing one calls its Click with this window.</summary>
		void ShowMenu()
		{
			AddInsMenu.DropDownItems.Clear();
			foreach (SoldeTec.MainMenuItem item in SoldeTec.Application.MainMenuItems)
			{
				SoldeTec.MainMenuItem chosen = item;
				AddInsMenu.DropDownItems.Add(item.Name, null, (s, e) => chosen.Click(this));
			}
		}

		protected override void OnFormClosed(FormClosedEventArgs e)
		{
			SoldeTec.Application.OnShowStatus -= ShowStatus;
			SoldeTec.Application.MainMenuItems.OnItemCollectionAdd -= MenuChanged;
			SoldeTec.Application.MainMenuItems.OnItemCollectionRemove -= MenuChanged;
			SoldeTec.Application.DataService.Datasave.OnMenusUpdated -= MenusUpdated;
			System.Windows.Forms.Application.RemoveMessageFilter(this);
			base.OnFormClosed(e);
		}
	}
}
