using System;
using System.Data.SqlServerCe;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace ScanLink
{
	/// <summary>
	/// The database and the device: opens CYNENIA.sdf (made with its schema when missing), holds the
	/// background thread's own connection, and asks the device for its model, id and windows.
	/// </summary>
	internal class DbFunc
	{
		// Set while the UI waits for the database; a background writer pauses for it.
		public static volatile bool WaitingForBackground = false;

		private static SqlCeConnection backConnection = null;

		private const string DataFile = Global.Const.DATA_DIR + "CYNENIA.sdf";
		private const string ConnectionString = "Data Source=" + DataFile;

		public static void OpenDatabase()
		{
			bool missing = !File.Exists(DataFile);
			if (missing)
				new SqlCeEngine(ConnectionString).CreateDatabase();
			Global.connDb = new SqlCeConnection(ConnectionString);
			Global.connDb.Open();
			if (missing)
				using (StreamReader schema = new StreamReader(typeof(DbFunc).Assembly.GetManifestResourceStream("ScanLink.schema.sql")))
					foreach (string table in schema.ReadToEnd().Split(';'))
						new SqlCeCommand(table, Global.connDb).ExecuteNonQuery();
		}

		public static SqlCeConnection Connection(bool backThread)
		{
			if (!backThread)
				return Global.connDb;
			if (backConnection == null)
			{
				backConnection = new SqlCeConnection(ConnectionString);
				backConnection.Open();
			}
			return backConnection;
		}

		[DllImport("coredll.dll")]
		private static extern int SystemParametersInfo(int uiAction, int uiParam, StringBuilder pvParam, int fWinIni);

		[DllImport("coredll.dll")]
		private static extern int GetDeviceUniqueID(byte[] appData, int cbApplicationData, int dwDeviceIDVersion, byte[] deviceIDOutput, ref int pcbDeviceIDOutput);

		[DllImport("coredll.dll")]
		public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

		public static string GetOEMInfo()
		{
			const int SPI_GETOEMINFO = 258;
			StringBuilder info = new StringBuilder(128);
			SystemParametersInfo(SPI_GETOEMINFO, info.Capacity, info, 0);
			return info.ToString();
		}

		public static byte[] GetDeviceID(string appString)
		{
			byte[] appData = Encoding.ASCII.GetBytes(appString);
			byte[] id = new byte[20];
			int size = id.Length;
			GetDeviceUniqueID(appData, appData.Length, 1, id, ref size);
			return id;
		}
	}
}
