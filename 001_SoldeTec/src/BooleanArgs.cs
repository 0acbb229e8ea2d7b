/*
 * Event arguments carrying a success flag and a message; Application.Close sets Success true.
 */
using System;

namespace SoldeTec
{
	public class BooleanArgs : EventArgs
	{
		public bool Success;
		public string Message;
		
		public BooleanArgs(bool success, string message): base()
		{
			Success = success;
			Message = message;
		}

	}
}
