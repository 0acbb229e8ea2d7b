/*
 * Holds the RSDBService1 proxies, one settable property per service, and is reached through
 * Application.DataService. The constructor ignores its parent and sets nothing, so every property
 * reads null until a caller assigns it.
 */
using RSDBService1;

namespace SoldeTec
{
	public class DataService
	{

		RSFiles1 _rsfiles;
		RSFunctions1 _rsfunctions;
		RSProperties1 _rsproperties;
		Invoicing _invoicing;
		WDS1 _wds;
		RSDatasave1 _rsdatasave;

		public DataService(object parent)
		{
		}

		public RSDBService1.Invoicing InvoiceServer
		{
			set{_invoicing=value;}
			get{return _invoicing;}
		}

		public RSDBService1.RSFiles1 DataFiles
		{
			set{_rsfiles=value;}
			get{return _rsfiles;}
		}

		public RSDBService1.RSFunctions1 DataServer
		{
			set{_rsfunctions=value;}
			get{return _rsfunctions;}
		}


		public RSDBService1.RSProperties1 DataProperties
		{
			set{_rsproperties=value;}
			get{return _rsproperties;}
		}


		public RSDBService1.WDS1 WDSSearch
		{
			set{_wds=value;}
			get{return _wds;}
		}


		public RSDBService1.RSDatasave1 Datasave
		{
			set{_rsdatasave=value;}
			get{return _rsdatasave;}
		}

	}

}
