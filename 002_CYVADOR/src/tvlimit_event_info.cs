/*
 * Carries the details of one variable limit event: the variable id, data format and size, the
 * value as a string, and the integers limitid and dir. It holds no unmanaged memory, so clear only
 * resets each field to zero or an empty string, and Dispose calls clear once.
 */
using System;

namespace CYVADOR
{
	public class TVLIMIT_EVENT_INFO:IDisposable
	{
		public uint   vid;
		public int    format;
		public int    asize;
		public string value;
		public int    limitid;
		public int    dir;

		private bool disposed = false;


		/* --------------------------------------------------------------------- */
		/* CONSTRUCTOR & DESTRUCTOR                                              */
		/* --------------------------------------------------------------------- */
		public TVLIMIT_EVENT_INFO()
		{
		}

		~TVLIMIT_EVENT_INFO()
		{
			Dispose();
		}

		public void Dispose()
		{
			if ( !disposed )
			{
				clear();
				disposed = true;
			}
		}

		/* --------------------------------------------------------------------- */
		/* INNER FUNCTIONS                                                       */
		/* --------------------------------------------------------------------- */
		public void clear()
		{
			vid      = 0;
			format   = 0;
			asize    = 0;
			value    = "";
			limitid  = 0;
			dir      = 0;
		}
	}
}
