// Stand-in for the host program of the add-ins: it sets SoldeTec.Application going as the host
// would (data service, custom tables, settings, factory, file server, menus, status bar) and starts
// the add-in named on its command line. Not the real host; just enough for the add-ins to run.
using System;
using System.Configuration;
using System.Data;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using RSDBService1;

namespace RSHost
{
	/// <summary>The host's settings: read from RSHost.exe.config, or made by a caller.</summary>
	public class HostSettings
	{
		public string LoginName { get; set; }
		public string ShortUser { get; set; }
		public bool IsManager { get; set; }
		public bool AllowExportToClipboard { get; set; }
		public bool QueryOnClose { get; set; }
		public bool ShowAvailability { get; set; }
		public string ConnectionString { get; set; }
		public string FileStore { get; set; }

		public static HostSettings FromConfig()
		{
			var s = ConfigurationManager.AppSettings;
			return new HostSettings
			{
				LoginName = s["LoginName"],
				ShortUser = s["ShortUser"],
				IsManager = bool.Parse(s["IsManager"]),
				AllowExportToClipboard = bool.Parse(s["AllowExportToClipboard"]),
				QueryOnClose = bool.Parse(s["QueryOnClose"]),
				ShowAvailability = bool.Parse(s["ShowAvailability"]),
				ConnectionString = s["ConnectionString"],
				FileStore = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, s["FileStore"]),
			};
		}
	}

	/// <summary>The host's object factory, reached late-bound by the add-ins.</summary>
	public class Factory
	{
		public string GetStringKey()
		{
			return Guid.NewGuid().ToString("N");
		}

		public UsersExplorer GetUsersExplorer()
		{
			return new UsersExplorer();
		}

		/// <summary>Opens the window of a vacancy (its Vacancies row).</summary>
		public void ShowVacancy(string jobNumber, string company)
		{
			new VacancyWindow(jobNumber, company).Show();
		}

		public void ShowMyCandidates()
		{
			using (var list = new MyCandidatesList())
				list.ShowDialog();
		}

		public object GetDataObject()
		{
			return new DocumentData(new[] { "Interviews" });
		}

		public Form GetNewInterview(object dataObject, string id)
		{
			return new InterviewDialog((DocumentData)dataObject, id);
		}

		/// <summary>The host's quick text dialog for a mobile number (ShowDialog, GetText, Dispose).</summary>
		public object GetQuickText(string mobile)
		{
			return new QuickText(mobile);
		}

		/// <summary>Shows the contact's window.</summary>
		public void ShowContact(string id, string name, int page)
		{
			new ContactWindow(id, name).Show();
		}
	}

	/// <summary>The host's file server: copies of the file store's files.</summary>
	public class FileServer
	{
		readonly string _fileStore;

		public FileServer(string fileStore)
		{
			_fileStore = fileStore;
		}

		/// <summary>A temporary copy of a file of the file store, or null when the store has none.</summary>
		public string ToTempFile(string relativePath)
		{
			string source = Path.Combine(_fileStore, relativePath.Replace('\\', Path.DirectorySeparatorChar));
			if (!File.Exists(source))
				return null;
			string copy = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + Path.GetExtension(source));
			File.Copy(source, copy);
			return copy;
		}
	}

	public static class Host
	{
		/// <summary>Sets SoldeTec.Application up as the host does before it loads an add-in.</summary>
		public static void Setup(HostSettings settings)
		{
			var service = SoldeTec.Application.DataService;
			service.DataServer = new RSFunctions1(settings.ConnectionString);
			service.Datasave = new RSDatasave1(settings.ConnectionString);
			service.DataProperties = new RSProperties1(settings.ConnectionString);
			service.DataFiles = new RSFiles1(settings.FileStore);
			service.InvoiceServer = new Invoicing();
			service.WDSSearch = new WDS1();

			var tables = new DataSet();
			foreach (string name in new[] { "Users", "Teams", "Settings" })
				tables.Tables.Add(service.DataServer.SQLQuery("SELECT * FROM " + name));
			SoldeTec.Application.CustomTables = tables;
			SoldeTec.Application.Settings = settings;
			SoldeTec.Application.LoginName = settings.LoginName;
			SoldeTec.Application.ShortUser = settings.ShortUser;
			SoldeTec.Application.Factory = new Factory();
			SoldeTec.Application.FileServer = new FileServer(settings.FileStore);
			SoldeTec.Application.MainMenuItems.Clear();
			SoldeTec.Application.Menus.Clear();
			SoldeTec.Application.Menus.Add(SoldeTec.Application.Menus.New("Main", string.Empty, "Main", null));
		}

		/// <summary>Creates the start class of an add-in, as its line in the .config file names it,
		/// and shows it when it is a form.</summary>
		public static object StartAddIn(string addIn, IWin32Window owner)
		{
			string typeName = ConfigurationManager.AppSettings["AddIn." + addIn];
			if (typeName == null)
				throw new ArgumentException("Unknown add-in: " + addIn);
			// An add-in with a Document.<name> key edits a document of those tables: it is opened and
			// made active first, and the window's CloseQuery is asked when it closes.
			string tables = ConfigurationManager.AppSettings["Document." + addIn];
			SoldeTec.Document document = tables == null ? null : DocumentData.Open(addIn, tables.Split(','));
			object started = Activator.CreateInstance(Type.GetType(typeName, true));
			var form = started as Form;
			if (form != null && document != null)
				DocumentData.ShowAsDocument(form, owner as Form, document);
			if (form != null)
				form.Show(owner);
			return started;
		}

		[STAThread]
		static void Main(string[] args)
		{
			System.Windows.Forms.Application.EnableVisualStyles();
			// The add-ins are written for the culture of the host's users (money in £, day-month dates).
			var culture = new CultureInfo(ConfigurationManager.AppSettings["Culture"]);
			Thread.CurrentThread.CurrentCulture = culture;
			Thread.CurrentThread.CurrentUICulture = culture;
			Setup(HostSettings.FromConfig());
			var window = new MainWindow();
			if (args.Length > 0)
				window.Shown += (s, e) => window.AddIn = StartAddIn(args[0], window);
			System.Windows.Forms.Application.Run(window);
		}
	}
}
