/*
 * Answer flags for a close query, all false until a handler sets one.
 */
using System;

namespace SoldeTec
{
	public class DialogResultArgs: EventArgs
	{
		public bool Yes=false;
		public bool No=false;
		public bool Cancel=false;

		public DialogResultArgs():base()
		{
		}
	}
}
