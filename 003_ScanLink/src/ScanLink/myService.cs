using System;
using System.Net;
using System.Runtime.InteropServices;

namespace ScanLink
{
	/// <summary>
	/// The program's cynenia service. Before an upload it brings up the device's link to the
	/// service host through the connection manager when the GPRSEnabled setting is on.
	/// </summary>
	internal class myService : ScanLink.WebReference.cyneniaService
	{
		const int CONNMGR_PARAM_GUIDDESTNET = 0x1;
		const int CONNMGR_PRIORITY_USERINTERACTIVE = 0x8000;
		const int CONNMGR_STATUS_CONNECTED = 0x10;

		[StructLayout(LayoutKind.Sequential)]
		class ConnectionInfo
		{
			public int cbSize = Marshal.SizeOf(typeof(ConnectionInfo));
			public int dwParams = CONNMGR_PARAM_GUIDDESTNET;
			public int dwFlags;
			public int dwPriority = CONNMGR_PRIORITY_USERINTERACTIVE;
			public int bExclusive;
			public int bDisabled;
			public Guid guidDestNet;
			public IntPtr hWnd;
			public int uMsg;
			public IntPtr lParam;
			public int ulMaxCost;
			public int ulMinRcvBw;
			public int ulMaxConnLatency;
		}

		[DllImport("cellcore.dll")]
		static extern int ConnMgrMapURL(string url, ref Guid network, IntPtr index);

		[DllImport("cellcore.dll")]
		static extern int ConnMgrEstablishConnectionSync(ConnectionInfo info, out IntPtr connection, int timeout, out int status);

		public void RaiseGPRSConnection()
		{
			if (!MyAppSettings.Default.GPRSEnabled)
				return;
			ConnectionInfo info = new ConnectionInfo();
			IntPtr connection;
			int status;
			if (ConnMgrMapURL(Url, ref info.guidDestNet, IntPtr.Zero) != 0 ||
				ConnMgrEstablishConnectionSync(info, out connection, 30000, out status) != 0 || status != CONNMGR_STATUS_CONNECTED)
				throw new WebException("Could not establish connection to network.");
		}
	}

	/// <summary>
	/// The program's TOD service, which commissions the device and hands out its updates.
	/// </summary>
	internal class myTODService : ScanLink.WebTODReference.TODService
	{
	}
}
