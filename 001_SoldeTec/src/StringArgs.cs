/*
 * Event arguments carrying one string, used by the status, style and script events.
 */
using System;

namespace SoldeTec
{
	public class StringArgs : EventArgs
	{
		public string Data;

		public StringArgs(string data): base()
		{
			Data = data;
		}
	}
}
