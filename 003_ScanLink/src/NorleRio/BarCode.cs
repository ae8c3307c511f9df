using System;
using Symbol.Barcode;

namespace NorleRio
{
	/// <summary>
	/// One screen's use of the handheld's scanner: a read is armed at a time, and its result goes
	/// to the handler given to InitReader, which fetches it from MyReader.
	/// </summary>
	public class BarCode
	{
		public Reader MyReader;

		public void InitReader(EventHandler handler)
		{
			MyReader = new Reader();
			MyReader.ReadNotify += handler;
		}

		// The screens pass the handler they gave InitReader.
		public void StartRead(EventHandler handler)
		{
			MyReader.Read();
		}

		public void StopRead()
		{
			MyReader.CancelRead();
		}

		public void ShutDown()
		{
			MyReader.Dispose();
		}
	}
}
