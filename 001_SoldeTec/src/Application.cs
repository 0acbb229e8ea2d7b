/*
 * Acts as a single shared hub: static methods such as Open, Save, ShowStatus or RunScript raise
 * the matching static event only when a handler is attached, so callers reach the UI without
 * holding a reference to it. Session values are kept in static fields, while the tab, document,
 * explorer, inspector, toolbar and menu collections are built once by the private constructor. The
 * Active properties read and write each collection's Selected item. Closing flows from Close()
 * through the loop over Tabs to the OnClose event.
 */
using System;


namespace SoldeTec
{
	public class Application
	{
		/// <summary>
		/// RSItemArgs goes by ref, so a handler can replace the object and the raiser sees the new
		/// one; with several handlers, each later one receives whatever the earlier one left.
		/// </summary>
		public delegate void ItemEventHandler(object source, ref RSItemArgs e);
		public delegate void StringEventHandler(object source, StringArgs e);

		static public event EventHandler OnAboutForm;
		static public event EventHandler OnNew;
		static public event ItemEventHandler OnNewObject;
		static public event ItemEventHandler OnOpen;
		static public event ItemEventHandler OnDelete;
		static public event ItemEventHandler OnItemSaved;
		static public event EventHandler OnClose;
		static public event ItemEventHandler OnSave;
		static public event ItemEventHandler OnSetReminder;
		static public event StringEventHandler OnShowStatus;
		static public event StringEventHandler OnSetStyle;
		static public event StringEventHandler OnRunScript;


		private DataService _DataService;
		private static object _CustomTables;
		private static object _Factory;
		private static object _FileServer;
		private static String _UIStyle;
		private static String _LoginName;
		private static String _ShortUser;
		private static object _Settings;

		readonly ExplorerCollection _Explorers;
		readonly InspectorCollection _Inspectors;
		readonly TabCollection _Tabs;
		readonly DocumentCollection _Documents;
		readonly ToolBarCollection _ToolBars;
		readonly MainMenuItemCollection _MainMenuItems;
		readonly MenuCollection _Menus;


		/// <summary>
		/// Created when the class initialises; with a private constructor, the collections below
		/// exist once.
		/// </summary>
		static readonly Application instance = new Application();

		static private String _ExecutingPath= AppDomain.CurrentDomain.BaseDirectory;

		
		private Application()
		{

			_Tabs = new TabCollection(this);
			_ToolBars = new ToolBarCollection(this);
			_MainMenuItems = new MainMenuItemCollection(this);
			_Documents = new DocumentCollection(this);
			_Explorers = new ExplorerCollection(this);
			_Inspectors = new InspectorCollection(this);
			_Menus = new MenuCollection(this);
			_DataService = new DataService(this);

		}

		static public Application Instance
		{get	{	return instance;	}}


		public static void NewObject(object source, ref RSItemArgs e)
		{
			if (OnNewObject != null)
			{
				OnNewObject(source, ref e);
			}
		}

		/// <summary>
		/// Stores the style first, so UIStyle returns the new text even when no handler is
		/// attached.
		/// </summary>
		public static void SetStyle(object source, String text)
		{
			_UIStyle = text;
			if (OnSetStyle != null)
			{
				OnSetStyle(source, new StringArgs(text));	
			}            

		}

		public static void ShowStatus(object source, String text)
		{
			if (OnShowStatus != null)
			{
				OnShowStatus(source, new StringArgs(text));	
			}            
		}

		public static void New(object source, System.EventArgs e)
		{
			if (OnNew != null)
				OnNew(source, e);
		}

		/// <summary>
		/// Raises OnOpen only when ItemId is non-null and ItemType is a non-empty string; otherwise
		/// nothing happens.
		/// </summary>
		public static void Open(object source, ref RSItemArgs e)
		{

			if (e.ItemId != null && e.ItemType != null && e.ItemType.Length > 0)
			{
				if (OnOpen != null)
					OnOpen(source, ref e);
			}
		}

		/// <summary>
		/// Same guard as Open before OnDelete is raised.
		/// </summary>
		public static void Delete(object source, ref RSItemArgs e)
		{

			if (e.ItemId != null && e.ItemType != null && e.ItemType.Length > 0)
			{
				if (OnDelete != null)
					OnDelete(source, ref e);
			}
		}

		public static void SetReminder(object source, ref RSItemArgs e)
		{
			if (OnSetReminder != null)
				OnSetReminder(source, ref e);
		}

		public static void ItemSaved(object source, ref RSItemArgs e)
		{
			if (OnItemSaved != null)
				OnItemSaved(source, ref e);
		}

		/// <summary>
		/// Closes only the first tab, after its document answers QueryClose. A Cancel sets e to
		/// EventArgs.Empty so the caller sees the refusal; otherwise the tab closes and e becomes a
		/// BooleanArgs with Success true.
		/// </summary>
		public static void Close(object source, ref System.EventArgs e)
		{
			DialogResultArgs query = new DialogResultArgs();
			Tabs[0].Document.QueryClose(source, ref query);
			if (query.Cancel)
			{
				e = System.EventArgs.Empty;
				return;
			}
			Tabs[0].Close();
			e = new BooleanArgs(true, string.Empty);
		}
		
		/// <summary>
		/// OnSave is raised only while a document is active.
		/// </summary>
		public static void Save(object source, ref RSItemArgs e)
		{
			if (Application.ActiveDocument==null)
				return;

			if (OnSave != null)
				OnSave(source, ref e);

		}


		/// <summary>
		/// Closes tabs from the front until none remain, relying on each close removing Tabs[0],
		/// which TabCollection does when a tab raises OnClose. A cancel returns early without
		/// OnClose; example: with three tabs and a cancel on the second, two tabs stay open.
		/// </summary>
		public static void Close(object source, System.EventArgs e)
		{
			while (Tabs.Count>0)
			{
				Application.Close(source, ref e);
				// EventArgs.Equals compares references, so only null or the shared Empty instance
				// count as a cancel.
				if (e == null || System.EventArgs.Empty.Equals(e))
				{
					e = System.EventArgs.Empty;
					return;
				}
			}

			if (OnClose != null)
				OnClose(source, e);
		}

		/// <summary>
		/// With no tabs open, OnClose is raised at once with EventArgs.Empty.
		/// </summary>
		static public void Close()
		{
			Application.Close(Instance, System.EventArgs.Empty);
		}

		public static void About(object source, System.EventArgs e)
		{
			OnAboutForm(source, e);
		}


		public static void RunScript(object source, String s)
		{
			if (OnRunScript != null)
				OnRunScript(source, new StringArgs(s));
		}

		public static DataService DataService
		{
			get
			{
				return Instance._DataService;	
			}
			set
			{
				Instance._DataService = value;
			}
		}

		public static object CustomTables
		{
			get
			{
				return _CustomTables;
			}
			set
			{
				_CustomTables = value;
			}
		}

		public static object Factory
		{
			get
			{
				return _Factory;
			}
			set
			{
				_Factory = value;
			}
		}

		public static object FileServer
		{
			get
			{
				return _FileServer;
			}
			set
			{
				_FileServer = value;
			}
		}

		public static string UIStyle
		{
			get
			{
				return _UIStyle;
			}
			set
			{
				_UIStyle = value;
			}
		}

		public static string LoginName
		{
			get
			{
				return _LoginName;
			}
			set
			{
				_LoginName = value;
			}
		}

		public static string ShortUser
		{
			get
			{
				return _ShortUser;
			}
			set
			{
				_ShortUser = value;
			}
		}

		public static object Settings
		{
			get
			{
				return _Settings;
			}
			set
			{
				_Settings = value;
			}
		}

		/// <summary>
		/// Setting an Active property changes that collection's selection; no separate value is
		/// stored.
		/// </summary>
		public static Explorer ActiveExplorer
		{
			get{return Instance._Explorers.Selected;}
			set{Instance._Explorers.Selected = value;}
		}

		public static Inspector ActiveInspector
		{
			get{return Instance._Inspectors.Selected;}
			set{Instance._Inspectors.Selected = value;}
		}
		
		public static Document ActiveDocument
		{
			get{return Instance._Documents.Selected;}
			set{Instance._Documents.Selected = value;}
		}

		public static Tab ActiveTab
		{
			get{return Instance._Tabs.Selected;}
			set{Instance._Tabs.Selected = value;}
		}

		static public String ExecutingPath
		{
			get{return _ExecutingPath;}
			set{_ExecutingPath = value;}
		}

		static public TabCollection Tabs{get{ return Instance._Tabs;}}
		static public DocumentCollection Documents{get{return Instance._Documents;}}
		static public ToolBarCollection ToolBars{get{return Instance._ToolBars;}}
		static public MainMenuItemCollection MainMenuItems{get{return Instance._MainMenuItems;}}
		static public MenuCollection Menus{get{return Instance._Menus;}}
		static public ExplorerCollection Explorers{get{return Instance._Explorers;}}
		static public InspectorCollection Inspectors{get{return Instance._Inspectors;}}
	}
}
