/*
 * Static helpers for a handheld scanning client that keeps a local SQL CE store in step with a
 * remote web service and handles its user-facing odds and ends. Server replies (load plans, sort
 * types, package statuses, config) are written into local tables such as mvmt, sorts, uld and
 * currstatus, and locally captured scans are read back in batches, from a table or from a
 * tab-separated file, and posted as request arrays. All the methods share the static fields: the
 * two service proxies, the status-code list, the sort key and the pending-data flags. Some calls
 * must come first: LoadConfig must run after both proxies are created, StatusCodes must be created
 * before LoadStatusCodes fills it, and SortKey must be set before the table-count overload runs.
 * The class also covers sounds, key-press filters, registry lookup, the tracking-number check
 * digit, single-instance handling and self-update.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Data.SqlServerCe;
using System.IO;
using Microsoft.Win32;
using System.Threading;
using System.Text;

using ScanLink.WebTODReference;
using ScanLink.WebReference;
using Symbol.ResourceCoordination;

namespace ScanLink
{
    internal class Global
    {

        #region constants

        /// <summary>
        /// Flag values for keybd_event; 0x2 marks a key release and 0 a key press.
        /// </summary>
        const int KEYEVENTF_KEYUP = 0x2;
        const int KEYEVENTF_KEYDOWN = 0x0;

        // A named mutex already exists
        public const int NATIVE_ERROR_ALREADY_EXISTS = 183; // 0xB7;

        /// <summary>
        /// Paths and limits shared across the class. MAX_BATCH caps how many scans one batch load
        /// returns, RCV_DIR is where a downloaded update package is written, and MAX_RETRIES bounds
        /// the call attempts in GetCurrentStatus.
        /// </summary>
        public class Const
        {
            public const int MAX_BATCH = 50;
            public const string INBOX_DIR = "\\Application\\CYNENIA\\Inbox\\";
            public const string RCV_DIR = "\\Application\\CYNENIA\\Rcv\\";
            public const string DATA_DIR = "\\Program Files\\Tundra\\";
            public const int MAX_RETRIES = 2;
        }

        #endregion


        #region private data
        // Database Connection
        public static SqlCeConnection connDb = null;

        /// <summary>
        /// Main service proxy, used by every scan, status, ping and configuration call; LoadConfig
        /// sets its Url, so it must be assigned before that runs.
        /// </summary>
        public static myService webService = null;

        public static myTODService webTODService = null;

        #endregion			

        #region public data

        /// <summary>
        /// Whether the app is working in outbound or inbound mode; NONE until one is chosen.
        /// </summary>
        public static ModeType OnlineMode = ModeType.NONE;
        public static bool BatchMode = false;
        /// <summary>
        /// Set by CheckPendingData when unsent local ULD or package rows exist; nothing in this
        /// class ever clears them. PendingUlds also changes what UpdateUld deletes.
        /// </summary>
        public static bool PendingUlds = false;
        public static bool PendingPkgs = false;
        /// <summary>
        /// List of PkgStatus built by LoadStatusCodes and searched by the FindStatus methods; it
        /// stays null until a caller creates it, and LoadStatusCodes adds to it without clearing it
        /// first.
        /// </summary>
        public static System.Collections.ArrayList StatusCodes = null;
        /// <summary>
        /// When set, CheckForUpdate shuts it down before the application exits to install an
        /// update.
        /// </summary>
        public static sendUld SendUld = null;
        #endregion

		#region CreateProcess
		/// <summary>
		/// Sequential layout so the fields line up with the native PROCESS_INFORMATION block that
		/// CreateProcess fills: process handle, thread handle, process id, thread id.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
			public class ProcessInfo
		{
			public int hProcess;
			public int hThread;
			public int ProcessID;
			public int ThreadID;
		}

		[DllImport("Coredll.dll", SetLastError = true)]
		private static extern int CreateProcess(string imageName, string cmdLine, IntPtr lpProcessAttributes,
			IntPtr lpThreadAttributes, int boolInheritHandles,
			int dwCreationFlags, IntPtr lpEnvironment, IntPtr lpszCurrentDir,
			IntPtr si, ProcessInfo pi);

		[DllImport("CoreDll.dll")] private static extern int CloseHandle(IntPtr hProcess);

		/// <summary>
		/// Launches an executable without waiting for it. Returns false only when the native call
		/// reports failure (zero).
		/// </summary>
		public static bool CreateProcess(string ExeName, string CmdLine)
		{
			ProcessInfo Pi = new ProcessInfo();

			// All optional arguments are zero, so the child gets default attributes, environment
			// and working directory, and no startup info.
			if (0 == CreateProcess(ExeName, CmdLine, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, Pi))
				return false;

			// Both handles are closed at once because only the launch matters here; after this the
			// caller has no handle to wait on the child.
			CloseHandle((IntPtr) Pi.hThread);
			CloseHandle((IntPtr) Pi.hProcess);
			return true;
		}
		#endregion


		/// <summary>
		/// Current sort selection; SortDate starts as today's date. GetCount(string) filters its
		/// count by both fields.
		/// </summary>
		public class sortKey
		{
			public System.DateTime SortDate = System.DateTime.Today;
			public string SortType;
		}

		public class PkgStatus
		{
			public string Code;
			public string Desc;
			public string Beeps;
		}

		public enum ModeType
		{
			NONE = 0,
			OUTBOUND = 1,
			INBOUND = 2
		};

		public enum LanguageCodes
		{
			ENGLISH = 0
		};

		public enum DeviceTypes
		{
			MC7090 = 0,
			MC3000 = 1
		};

		public enum SoundTypes
		{
			SUCCESS = 0,
			FAIL = 1,
			ERROR = 2
		};

        public enum PlaySoundFlags : int
        {
            SND_SYNC = 0x0000,  /* play synchronously (default) */
            SND_ASYNC = 0x0001,  /* play asynchronously */
            SND_NODEFAULT = 0x0002,  /* silence (!default) if sound not found */
            SND_MEMORY = 0x0004,  /* pszSound points to a memory file */
            SND_LOOP = 0x0008,  /* loop the sound until next sndPlaySound */
            SND_NOSTOP = 0x0010,  /* don't stop any currently playing sound */
            SND_NOWAIT = 0x00002000, /* don't wait if the driver is busy */
            SND_ALIAS = 0x00010000, /* name is a registry alias */
            SND_ALIAS_ID = 0x00110000, /* alias is a predefined id */
            SND_FILENAME = 0x00020000, /* name is file name */
            SND_RESOURCE = 0x00040004  /* name is resource name or atom */
        } ;


		#region string functions
		
		/// <summary>
		/// Must be assigned before GetCount(string) is called; that method reads it without a null
		/// check.
		/// </summary>
		public static sortKey SortKey = null;

		/// <summary>
		/// Lenient integer parse that returns 0 when the text is not a whole number, e.g. "12x"
		/// gives 0; a null string also gives 0.
		/// </summary>
		public static int atoi(string s)
		{
			int ret = 0;
			try
			{
				ret = Convert.ToInt32(s);
			}
			catch(Exception) { }
			return ret;
		}
		
		/// <summary>
		/// Chooses the format by length. 14 or more characters are parsed as yyyyMMddHHmmss and
		/// fall back to the current time on failure, so a longer string such as 15 digits also
		/// falls back. Anything shorter is parsed as yyyyMMdd and falls back to today's date.
		/// </summary>
		public static DateTime ParseTimeDate(string dateStr)
		{
			DateTime ret;
			if (dateStr.Length >= 14)
			{
				try
				{
					ret = DateTime.ParseExact(dateStr, "yyyyMMddHHmmss", null);
				}
				catch (Exception)
				{
					ret = System.DateTime.Now;
				}
			}
			else
			{
				try
				{
					ret = DateTime.ParseExact(dateStr, "yyyyMMdd", null);
				}
				catch(Exception)
				{
					ret = System.DateTime.Today;
				}
			}
			return ret;
		}
		
		/// <summary>
		/// Cuts s down to at most max characters, e.g. ("ABCDEF", 3) gives "ABC". A negative max
		/// turns truncation off, and s must not be null.
		/// </summary>
		public static string MaxLength(string s, int max)
		{
			string ret = s;
			if ((max >= 0) && (s.Length > max))
			{
				ret = s.Substring(0, max);
			}
			return ret;
		}

		/// <summary>
		/// Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. O'Neil
		/// becomes O''Neil; null is returned unchanged.
		/// </summary>
		private static string SqlQuote(string s)
		{
			if (s == null)
				return s;
			return s.Replace("'", "''");
		}

		#endregion

		#region sound

        /// <summary>
        /// Native keyboard event injection; use the KEYEVENTF constants for dwFlags.
        /// </summary>
        [DllImport("coredll.dll", SetLastError = true)]
        public static extern void keybd_event(byte bVk, byte bScan, int dwFlags, int dwExtraInfo);

        [DllImport("coredll.dll")]
        public extern static int PlaySound(string szSound, IntPtr hModule, int flags);


		/// <summary>
		/// Two system wave files played one after another. SND_FILENAME without SND_ASYNC makes
		/// each call block until its sound finishes.
		/// </summary>
		public static void PlayAlarm()
		{
			try 
			{
				PlaySound("\\Windows\\exclam.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
				PlaySound("\\Windows\\question.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
			} 
			catch(Exception) {}		}

		/// <summary>
		/// Maps a result to a sound pattern: one tone for SUCCESS, three for FAIL and two for
		/// ERROR. All are played synchronously, so the caller waits for the whole pattern.
		/// </summary>
		public static void PlayAlarm(SoundTypes beeptype)
		{
			switch(beeptype)
			{
				case SoundTypes.SUCCESS:
					try 
					{
						PlaySound("\\Windows\\asterisk.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
					} 
					catch(Exception) {}			
					break;
				case SoundTypes.FAIL:
					try 
					{
						PlaySound("\\Windows\\exclam.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
						PlaySound("\\Windows\\question.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
						PlaySound("\\Windows\\asterisk.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
					} 
					catch(Exception) {}			
					break;
				case SoundTypes.ERROR:
					try 
					{
						PlaySound("\\Windows\\exclam.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
						PlaySound("\\Windows\\question.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
					} 
					catch(Exception) {}			
					break;
			}
		}

		/// <summary>
		/// Plays the pattern stored in a status code's Beeps column. Only "1" and "2" have sounds;
		/// any other code, including an empty one, plays nothing.
		/// </summary>
		public static void PlayBeep(string beepcode)
		{
			switch(beepcode)
			{
				case "1":
					try 
					{	
						PlaySound("\\Windows\\asterisk.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
					} 
					catch(Exception) {}			
					break;
				case "2":
					try 
					{	
						PlaySound("\\Windows\\empty.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
						PlaySound("\\Windows\\question.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
						PlaySound("\\Windows\\exclam.WAV", IntPtr.Zero, (int) PlaySoundFlags.SND_FILENAME);
					} 
					catch(Exception) {}			
					break;
			}
		}

		#endregion

		#region registry

		/// <summary>
		/// Reads a string setting from the app's HKLM key. CreateSubKey opens the key, or creates
		/// it if it is missing, and a missing value comes back as "".
		/// </summary>
		public static string GetRegistryParameter(string paramName)
		{
			RegistryKey key = Registry.LocalMachine.CreateSubKey("Software\\DALSALOR\\TundraSL");
			string tmp = (string) key.GetValue(paramName, "");
			key.Close();
			return tmp;
		}

		#endregion

		#region database

		/// <summary>
		/// Returns the terminal's electronic serial number from TerminalInfo, or "" if the query
		/// throws; every web request sends this as deviceName.
		/// </summary>
		public static string GetRegDeviceID()
		{
			string deviceId = "";
			// returns device id from symbol api
			try 
			{ 
				TerminalInfo ti = new TerminalInfo();
				deviceId = ti.ESN;
			} 
			catch(Exception) {}
			return deviceId;
		}

        /// <summary>
        /// Turns the id bytes from DbFunc.GetDeviceID into lowercase hex, two digits per byte, so
        /// {0x0A, 0xFF} becomes "0aff".
        /// </summary>
        public static string GetUniqueName()
        {
            byte[] myKey = DbFunc.GetDeviceID("MyAppString");

            StringBuilder id = new StringBuilder();

            for (int i = 0; i < myKey.Length; i++)
            {
                id.Append(string.Format("{0:x2}", myKey[i]));
            }

            return id.ToString();
        }

        public static bool DALSALORCheckSum(string s)
		{
			return DALSALORCheckSum(s, true);
		}

		/// <summary>
		/// Validates a package or tracking number by its prefix, its length and a trailing check
		/// digit. slen is the index of the last character, so TN_LEN, SC_LEN and TNX_LEN stand for
		/// lengths 11, 12 and 18. Traced example: "12345678902" has slen 10 and prefix "12", so
		/// nothing is dropped. Characters 1 to 9 are summed by parity: odd positions 2+4+6+8+0=20,
		/// even positions 3+5+7+9=24, doubled to 48. The total is 68, the next multiple of ten
		/// gives 70-68=2, and that matches the final digit.
		/// </summary>
		public static bool DALSALORCheckSum(string s, bool trackno)
		{
			const int TN_LEN = 10;
			const int TNX_LEN = 17;
			const int SC_LEN = 11;

			int i, sum, slen;
			string pre;
			int[] oddeven = new int[2] {0,0};

			s = s.ToUpper();
			slen = s.Length - 1;

			// With trackno set, only the three lengths are accepted; without it, any length from
			// 10 characters up passes this gate.
			if((trackno) && (slen != TN_LEN) && (slen != SC_LEN) && (slen != TNX_LEN)) return false;
			if(slen < 9) return false;

		    // Masking the low nibble turns the final character '0'..'9' into 0..9.
		    int chksum = s[slen] & 0x000f;
			pre = s.Substring(0, 2);
			// The 1Z prefix and the 18-character length must go together; either one without the
			// other fails.
			if(((slen == TNX_LEN) && (pre != "1Z")) || ((slen != TNX_LEN) && (pre == "1Z")))
				return false;
			if(((slen != SC_LEN) && (pre == "SC")) || (trackno && (slen == SC_LEN) && (pre != "SC")))
				return false;
			if((slen != TN_LEN) && (s[0] == 'B'))
				return false;
			if(s.Substring(0, 3) == "DALSALOR")
			{
				if(slen == (TN_LEN-1))
					return true;
				return false;
			}
			//the following prefixes are not tracking numbers: 420, 421
			if(slen == TN_LEN)
			{
				// Numbers of length 11 starting 420 or 421 are rejected before the checksum is
				// computed.
				string prefix = s.Substring(0, 3);
				if((prefix == "420") || (prefix == "421"))
					return false;
			}

			// For SC, 1Z and prefixes 90 to 94, the first character is dropped. The loop below
			// always skips index 0 and the check digit, so for "1Z" plus 16 characters the digit
			// covers the 15 characters between the prefix and the check digit.
			if(pre == "SC")
				s = s.Substring(1);
			else
				if((pre == "1Z") || ((pre.CompareTo("90") >= 0 )&&(pre.CompareTo("94") <= 0 ))||(pre == "SC"))
					s = s.Substring(1);
						
			oddeven[0] = 0;
			oddeven[1] = 0;
			slen = s.Length - 1;

			// Index parity picks the bucket: odd positions add to oddeven[1] and even positions to
			// oddeven[0].
			for(i=1; i < slen; i++)
				oddeven[i % 2] += CharToNum(s[i]);
								
			// Only the even-position sum is doubled before the two sums are added.
			oddeven[0] *= 2;

			sum = oddeven[0] + oddeven[1];
			// Distance up to the next multiple of ten, e.g. 47 gives 50-47=3. An exact multiple
			// such as 50 gives 10, which the next line turns into 0.
			sum = (((sum)/10+1) * 10) - sum;
			if(sum == 10) sum = 0;
			return (sum == chksum);
		}
		/// <summary>
		/// Maps a character to a digit for the checksum: 'A'..'H' give 2..9, 'I'..'R' give 0..9 and
		/// 'S'..'Z' give 0..7. Anything else keeps its low nibble, so '0'..'9' give 0..9. Example:
		/// 'C' (67) - 63 = 4.
		/// </summary>
		public static byte CharToNum(char c)
		{
			byte ret;

			if ((c >= 'A') && (c <= 'H')) ret = (byte) (c-63);
			else
				if((c >= 'I') && (c <= 'R')) ret = (byte)(c-73);
			else
				if((c >= 'S') && (c <= 'Z')) ret = (byte)(c-83);
			else
				ret = (byte)(c & 0x000f);
			return ret;
		}

		/// <summary>
		/// ASCII-only digit test, so other Unicode digits are not accepted.
		/// </summary>
		public static bool iswdigit(char c)
		{
			return (c.CompareTo('0') >= 0) && (c.CompareTo('9') <= 0);
		}

		/// <summary>
		/// ASCII letters of either case, plus the space character, which lets name fields hold
		/// spaces.
		/// </summary>
		public static bool iswalpha(char c)
		{
			return 
				((c.CompareTo('A') >= 0) && (c.CompareTo('Z') <= 0)) ||
				((c.CompareTo('a') >= 0) && (c.CompareTo('z') <= 0)) ||
				(c.CompareTo(' ') == 0);
		}

		/// <summary>
		/// Filters a keystroke: setting Handled drops the key. Digits, '.' and Backspace get
		/// through, and nothing limits how many dots are typed.
		/// </summary>
		public static void FloatOnly(KeyPressEventArgs e) 
		{
			if ( !iswdigit(e.KeyChar) && ( e.KeyChar != '.') && ( e.KeyChar != (char)(Keys.Back) ))
			{
				e.Handled = true;
			}

		}

		public static void AlphaNumOnly(KeyPressEventArgs e) 
		{
			if ( !iswdigit(e.KeyChar) && ( !iswalpha(e.KeyChar)) && ( e.KeyChar != (char)(Keys.Back) ))
			{
				e.Handled = true;
			}

		}

		public static void AlphaOnly(KeyPressEventArgs e) 
		{
			if ( !iswalpha(e.KeyChar) &&  ( e.KeyChar != (char)(Keys.Back) ))
			{
				e.Handled = true;
			}

		}

		public static void NumOnly(KeyPressEventArgs e) 
		{
			if ( !iswdigit(e.KeyChar) && ( e.KeyChar != (char)(Keys.Back) )) 
			{
				e.Handled = true;
			}

		}

		/// <summary>
		/// Upper-cases the text and then puts the caret back at the end, since replacing Text would
		/// otherwise move it.
		/// </summary>
		public static void TextBoxToUpper(TextBox myTextBox) 
		{
			int mypos = myTextBox.Text.Length;
			myTextBox.Text = myTextBox.Text.ToUpper();
			myTextBox.Select(mypos, 0);
		}

		/// <summary>
		/// Replaces the whole local mvmt table with the load plans from the server, keeping only
		/// those for the configured location. Null entries and entries for other locations are
		/// skipped, and an empty or null array just leaves the table empty.
		/// </summary>
		public static void UpdateMvmt(XmlLoadPlan[] loads)
		{

			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();

			// The delete runs even when no loads arrived, so an empty reply clears every movement.
			s.ExecuteNonQuery("DELETE FROM mvmt");

			if(!((loads == null) || (loads.Length == 0)))
			foreach (XmlLoadPlan aLoad in loads)
				if(!((aLoad == null) || (aLoad.location != MyAppSettings.Default.Location)))
				{
					ctx.Add("location", aLoad.location);
					ctx.Add("mvmtnum", aLoad.mvmtNum);
					ctx.Add("mvmttype", aLoad.mvmtType);
					// Only the start year is raised to 2000, e.g. a year of 1 becomes 2000; the
					// end date is used as sent.
					if (aLoad.startDate.year < 2000) aLoad.startDate.year = 2000;
					DateTime dtStartTime = new DateTime(
						aLoad.startDate.year, aLoad.startDate.month, aLoad.startDate.day,
						0, 0, 0);
					DateTime dtEndTime = new DateTime(
						aLoad.endDate.year, aLoad.endDate.month, aLoad.endDate.day,
						0, 0, 0);
					ctx.Add("mvmtstartdate", dtStartTime);
					ctx.Add("mvmtenddate", dtEndTime);
					ctx.Add("loadname", aLoad.loadChartId);
					ctx.Add("sorttype", aLoad.sortType);
					ctx.Add("sun", aLoad.onSunday);
					ctx.Add("mon", aLoad.onMonday);
					ctx.Add("tue", aLoad.onTuesday);
					ctx.Add("wed", aLoad.onWednesday);
					ctx.Add("thu", aLoad.onThursday);
					ctx.Add("fri", aLoad.onFriday);
					ctx.Add("sat", aLoad.onSaturday);
					ctx.Add("datacapt", aLoad.dataCaptReq);
					s.ExecuteNonQuery(ctx.BuildInsert("INSERT INTO mvmt"));
					ctx.Clear();
				}
			s.Close();
		}

		/// <summary>
		/// Replaces the sorts table with the given sort type names; null names are skipped.
		/// </summary>
		public static void UpdateSorts(string[] sorts)
		{
			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();

			s.ExecuteNonQuery("DELETE FROM sorts");

			if(!((sorts == null) || (sorts.Length == 0)))
				foreach (string aSort in sorts)
					if(aSort != null)
					{
						ctx.Add("sorttype", aSort);
						s.ExecuteNonQuery(ctx.BuildInsert("INSERT INTO sorts"));
						ctx.Clear();
			}
			s.Close();
		}

        /// <summary>
        /// Deletes currstatus rows from the top 1000 change ids whose event date is four or more
        /// days back. Example: MAX(changeid)=5000 gives a threshold of 4000, and the rows above it
        /// dated on or before today minus four days are deleted. The max is then read again and the
        /// window recomputed, until none of those rows remain.
        /// </summary>
        public static void CleanupCurrentStatus(bool backThread)
        {
            DateTime expireDate = System.DateTime.Today.AddDays(-4.0);
            int statusCount = 0;

            SqlStmt s = new SqlStmt();

            // A max of 0 or below means the table is empty or has only non-positive ids, and then
            // nothing is deleted.
            long maxChangeId = GetLastChangeID(backThread);

            if (maxChangeId > 0)
            {
                maxChangeId -= 1000;
                statusCount = GetStatusCount(backThread, maxChangeId, expireDate);

                while (statusCount > 0)
                {
                    // The date goes in as a yyyy/MM/dd HH:mm:ss literal that the database compares
                    // with eventdate.
                    s.Execute(string.Format("DELETE FROM currstatus WHERE changeid > {0} AND eventdate <= '{1}'", maxChangeId, expireDate.ToString("yyyy/MM/dd HH:mm:ss")));
                    maxChangeId = GetLastChangeID(backThread) - 1000;
                    statusCount = GetStatusCount(backThread, maxChangeId, expireDate);
                }
            }

            s.Close();
        }

        /// <summary>
        /// Counts the rows that CleanupCurrentStatus would delete: change id above chgid and event
        /// date on or before edate.
        /// </summary>
        public static int GetStatusCount(bool backThread, long chgid, DateTime edate)
        {
            int cnt = 0;

            SqlStmt s = new SqlStmt(backThread);
            s.Execute(string.Format("SELECT count(*) AS cnt FROM currstatus WHERE changeid > {0} AND eventdate <= '{1}'", chgid, edate.ToString("yyyy/MM/dd HH:mm:ss")));

            if (s.Read())
            {
                cnt = s.fetchInt("cnt");
            }

            s.Close();

            return cnt;
        }


        /// <summary>
        /// Total rows in currstatus, read through a statement opened for the given thread context.
        /// </summary>
        public static int GetStatusCount(bool backThread)
        {
            int cnt = 0;

            SqlStmt s = new SqlStmt(backThread);
            s.Execute("SELECT count(*) AS cnt FROM currstatus");

            if (s.Read())
            {
                cnt = s.fetchInt("cnt");
            }

            s.Close();

            return cnt;
        }

        /// <summary>
        /// Highest change id held locally, or 0 if no row is read. GetCurrentStatus sends it as
        /// request.highest so the server sends only newer records.
        /// </summary>
        public static long GetLastChangeID(bool backThread)
        {
            long ret = 0;

            SqlStmt s = new SqlStmt(backThread);
            s.Execute("SELECT MAX(changeid) AS cnt FROM currstatus");

            if (s.Read())
            {
                ret = s.fetchInt64("cnt");
            }

            s.Close();

            return ret;
        }

        /// <summary>
        /// Inserts server status records into currstatus. Only the foreground path runs the cleanup
        /// first. Each row is stamped with today's date as eventdate, which is the date the cleanup
        /// later ages rows by.
        /// </summary>
        public static void UpdateCurrentStatus(XmlCurrentStatus[] pkgStatusList, bool backThread)
        {
            if (!backThread)
            {
                CleanupCurrentStatus(backThread);
            }

            if (!((pkgStatusList == null) || (pkgStatusList.Length == 0)))
            {
                SqlStmt s = new SqlStmt(backThread);
                NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();

                foreach (XmlCurrentStatus aPkgStatus in pkgStatusList)
                {
                    // A 5 ms pause per row slows the insert loop.
                    System.Threading.Thread.Sleep(5);
                    ctx.Add("changeid", aPkgStatus.changeId);
                    ctx.Add("tracknum", aPkgStatus.trkNum);
                    if (aPkgStatus.status != null) ctx.Add("statuscode", aPkgStatus.status);
                    if (aPkgStatus.reason != null) ctx.Add("reasoncode", aPkgStatus.reason);
                    ctx.Add("fl3", aPkgStatus.fl3);
                    ctx.Add("fl8", aPkgStatus.fl8);
                    ctx.Add("fl9", aPkgStatus.fl9);
                    ctx.Add("fl10", aPkgStatus.fl10);
                    ctx.Add("fl14", aPkgStatus.fl14);
                    // eventdate is the local receive date, not a date from the server record.
                    ctx.Add("eventdate", DateTime.Today);
                    s.ExecuteNonQuery(ctx.BuildInsert("INSERT INTO currstatus"));
                    ctx.Clear();

                    // When DbFunc.WaitingForBackground is set, the background thread closes its
                    // statement, waits in 5 ms steps until the flag clears and then reopens. The
                    // foreground path does not react to the flag.
                    if (DbFunc.WaitingForBackground)
                    {
                        if (backThread)
                        {
                            s.Close();
                            while (DbFunc.WaitingForBackground)
                            {
                                System.Threading.Thread.Sleep(5);
                            }

                            s = new SqlStmt(backThread);
                        }
                    }
                }
                s.Close();
            }
        }

		public static void UpdateUld(XmlUld[] ulds)
		{
			UpdateUld(ulds, false);
		}

		/// <summary>
		/// Loads server ULDs into the uld table. Each row is marked srv=1 and not closed, with the
		/// current time cut to whole seconds.
		/// </summary>
		public static void UpdateUld(XmlUld[] ulds, bool append)
		{
			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();
			if(!append)
			{
				string st = "DELETE FROM uld";
				// While local ULD changes are pending, only server rows that are still open are
				// removed, so locally created or closed ULDs wait to be sent. Otherwise the table
				// is cleared completely, unless append is set.
				if(PendingUlds)
					st += " WHERE srv=1 AND closeuld=0";
				s.ExecuteNonQuery(st);
			}
			if(!((ulds == null) || (ulds.Length == 0)))
				foreach (XmlUld anUld in ulds)
				{
					ctx.Add("mvmtnum", anUld.mvmtNum);
					ctx.Add("loadname", anUld.loadChartId);
					DateTime dtSort = new DateTime(
						anUld.sortDate.year, anUld.sortDate.month, anUld.sortDate.day,
						0, 0, 0);
					ctx.Add("sortdate", dtSort);
					ctx.Add("sorttype", anUld.sortType);
					ctx.Add("uldnum", anUld.uldNumber);
					ctx.Add("sealnum", anUld.sealNumber);
					ctx.Add("srv", true);
					ctx.Add("closeuld", false);
					DateTime eventDate = System.DateTime.Now;
					DateTime dtEvent = new DateTime(eventDate.Year, eventDate.Month, eventDate.Day,
						eventDate.Hour, eventDate.Minute, eventDate.Second);
					ctx.Add("eventtime", dtEvent);
					ctx.Add("deleteuld", false);
					s.ExecuteNonQuery(ctx.BuildInsert("INSERT INTO uld"));
					ctx.Clear();
				}
			s.Close();
		}


		public static string SaveUld(XmlUld bUld)
		{
			return SaveUld(bUld, false, 0);
		}

		/// <summary>
		/// Validates and stores a ULD; an empty return string means success. The ULD number is
		/// checked first: if it exists and this is not a close, the call fails as a duplicate. The
		/// seal is then checked: an existing seal is marked closed with prcFull when closing and is
		/// a duplicate otherwise. A new seal is inserted as a local row (srv=0) whose closeuld is
		/// set from closeFlag.
		/// </summary>
		public static string SaveUld(XmlUld bUld, bool closeFlag, int prcFull)
		{
			string errMsg = "";
			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();
			// When closeFlag is set, an existing ULD number does not fail here, so closing can go
			// on to the seal lookup.
			s.Execute("SELECT * FROM uld WHERE uldnum='" + SqlQuote(bUld.uldNumber) + "'");
			if(s.Read() && !closeFlag)
				errMsg = "Duplicate ULD";
			else
			{
				s.Execute("SELECT * FROM uld WHERE sealnum='" + SqlQuote(bUld.sealNumber) + "'");
				if(s.Read())
				{
					if(closeFlag)
					s.ExecuteNonQuery("UPDATE uld SET closeuld=1, prcFull="
						+ prcFull +" WHERE sealnum='" + SqlQuote(bUld.sealNumber) + "'");
					else
						errMsg = "Duplicate Seal Number";
				}
				else
				{
					ctx.Add("mvmtnum", bUld.mvmtNum);
					ctx.Add("loadname", bUld.loadChartId);
					DateTime dtSort = new DateTime(
						bUld.sortDate.year, bUld.sortDate.month, bUld.sortDate.day,
						0, 0, 0);
					ctx.Add("sortdate", dtSort);
					ctx.Add("sorttype", bUld.sortType);
					ctx.Add("uldnum", bUld.uldNumber);
					ctx.Add("sealnum", bUld.sealNumber);
					ctx.Add("srv", false);
					ctx.Add("closeuld", closeFlag);
					ctx.Add("prcFull", prcFull);
					DateTime eventDate = System.DateTime.Now;
					DateTime dtEvent = new DateTime(eventDate.Year, eventDate.Month, eventDate.Day,
						eventDate.Hour, eventDate.Minute, eventDate.Second);
					ctx.Add("eventtime", dtEvent);
					ctx.Add("deleteuld", false);
					s.ExecuteNonQuery(ctx.BuildInsert("INSERT INTO uld"));
				}
			}
			s.Close();
			return errMsg;
		}

		/// <summary>
		/// Deletes a locally created ULD found by seal: it is flagged with deleteuld=1 and its
		/// added packages are switched to removed and stamped with the current time. Returns false
		/// when the seal is unknown or the ULD came from the server (srv set).
		/// </summary>
		public static bool DeleteUld(string seal)
		{
			bool bRes = false;
			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();
			s.Execute("SELECT * FROM uld WHERE sealnum='" + SqlQuote(seal) + "'");
			if(s.Read())
			{
				if(s.fetchBool("srv"))
					bRes = false;
				else
				{
					s.ExecuteNonQuery("UPDATE uld SET deleteuld=1 WHERE sealnum='" + SqlQuote(seal) + "'");
					// Only packages still marked as added are switched to removed, and only if at
					// least one exists.
					s.Execute("SELECT * FROM pkgs WHERE sealnum='" + SqlQuote(seal) + "' AND addp=1");
					if(s.Read())
						s.ExecuteNonQuery("UPDATE pkgs SET addp=0, remp=1, eventtime={ts '" +
							System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") +
							"'} WHERE sealnum='" + SqlQuote(seal) + "' AND addp=1");
					bRes = true;
				}
			}
			s.Close();
			return bRes;
		}

		/// <summary>
		/// Pre-check before creating a ULD; the seal is checked before the ULD number, so when both
		/// already exist the message reports the seal.
		/// </summary>
		public static string CheckUld(string uldNum, string sealNum)
		{
			string errMsg = "";
			SqlStmt s = new SqlStmt();
			NorleRio.SqlHelper ctx = new NorleRio.SqlHelper();
			s.Execute("SELECT * FROM uld WHERE sealnum='" + SqlQuote(sealNum) + "'");
			if(s.Read())
				errMsg = "Duplicate Seal Number";
			else
			{
				s.Execute("SELECT * FROM uld WHERE uldnum='" + SqlQuote(uldNum) + "'");
				if(s.Read())
					errMsg = "Duplicate ULD";
			}
			s.Close();
			return errMsg;
		}

		/// <summary>
		/// Highest uldid stored for the ULD number, ignoring rows with -1; returns -1 when there is
		/// none.
		/// </summary>
		public static int GetUldId(string uldNum)
		{
			int uldId = -1;
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM uld WHERE uldnum='" + SqlQuote(uldNum) + "' AND uldid<>-1 ORDER BY uldid DESC");
			if(s.Read())
			{
				uldId = s.fetchInt("uldid");
			}
			s.Close();
			return uldId;
		}

		/// <summary>
		/// True when any ULD row matches movement, load, sort type and sort date, whether or not it
		/// is closed.
		/// </summary>
		public static bool FoundOpenULDs(DateTime sortDate, string mvmt, string load, string sortType)
		{
			bool retval = false;
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM uld WHERE mvmtnum='" + SqlQuote(mvmt) +
				"' AND loadname='" + SqlQuote(load) + "' AND sorttype='" + SqlQuote(sortType) +
				"' AND sortdate={d '" + sortDate.ToString("yyyy-MM-dd") +"'}");
			if(s.Read())
				retval = true;
			s.Close();
			return retval;
		}

		public static bool FoundPkgs(string uld, string seal)
		{
			bool retval = false;
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM pkgs WHERE uldnum='" + SqlQuote(uld) + "' AND sealnum='" + 
				SqlQuote(seal) + "'");
			if(s.Read())
				retval = true;
			s.Close();
			return retval;
		}

		/// <summary>
		/// Counts tracking numbers whose latest row, by ascending eventtime, is not a removal. A
		/// group is counted when the next tracking number starts or the rows end, using the remp
		/// flag of the group's last row. Example: A add, A remove, B add gives 1.
		/// </summary>
		public static int GetCount2(string uld, string seal)
		{
			int retval = 0;
			string lasttrack = "";
			bool remFlag = false;
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM pkgs WHERE uldnum='" + SqlQuote(uld) + "' AND sealnum='" + 
				SqlQuote(seal) + "' ORDER BY tracknum, eventtime");
			while(s.Read())
			{
				if(lasttrack == "")
					lasttrack = s.fetch("tracknum");
				if((lasttrack != s.fetch("tracknum")) && !remFlag)
					retval++;
				lasttrack = s.fetch("tracknum");
				remFlag = s.fetchBool("remp");
			}
			if((lasttrack != "") && !remFlag)
				retval++;
			s.Close();
			if(retval < 0)
				retval = 0;
			return retval;
		}

		/// <summary>
		/// Gives the same count as GetCount2 by sorting newest first, with id breaking ties, so the
		/// first row of each tracking number decides. Example: rows A remove, A add, B add count
		/// only B, giving 1.
		/// </summary>
		public static int GetCount(string uld, string seal)
		{
			int retval = 0;
			string lasttrack = "";
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM pkgs WHERE uldnum='" + SqlQuote(uld) + "' AND sealnum='" + 
				SqlQuote(seal) + "' ORDER BY tracknum, eventtime DESC, id DESC");
			while(s.Read())
			{
				if((lasttrack != s.fetch("tracknum")) && !s.fetchBool("remp"))
					retval++;
				lasttrack = s.fetch("tracknum");
			}
			s.Close();
			if(retval < 0)
				retval = 0;
			return retval;
		}

		/// <summary>
		/// Counts rows in the named table for the current SortKey type and date; tablename is put
		/// into the SQL text as it is.
		/// </summary>
		public static int GetCount(string tablename)
		{
			int retval = 0;
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT count(*) AS cnt FROM " + tablename +
				" WHERE sorttype='" + SqlQuote(SortKey.SortType) +
				"' AND sortdate={d '" + SortKey.SortDate.ToString("yyyy-MM-dd") +"'}");
			if(s.Read())
				retval = s.fetchInt("cnt");
			s.Close();
			return retval;
		}

        /// <summary>
        /// Fills a status record from the newest currstatus row for its tracking number, by change
        /// id and then event date. The lookup runs only when both SmartEnabled and Security are on,
        /// and the method always returns true.
        /// </summary>
        public static bool GetPkgStatus(ref XmlCurrentStatus pkgStatus, bool infoOnly)
        {
            bool retval = true;
            // Three spaces is the "no status" code; it matches the blank code that LoadStatusCodes
            // stores, so FindStatusIndex can still find it.
            pkgStatus.status = "   ";

            if (MyAppSettings.Default.SmartEnabled && MyAppSettings.Default.Security)
            {
                SqlStmt s = new SqlStmt();
                s.Execute("SELECT * FROM currstatus WHERE tracknum='" + SqlQuote(pkgStatus.trkNum) + "' ORDER BY changeid DESC, eventdate DESC");

                if (s.Read())
                {
                    pkgStatus.changeId = s.fetchInt64("changeid");
                    pkgStatus.reason = s.fetch("reasoncode");
                    pkgStatus.status = s.fetch("statuscode");
                    if (pkgStatus.status.Length == 0) pkgStatus.status = "   ";
                    pkgStatus.fl3 = s.fetchBool("fl3");
                    pkgStatus.fl8 = s.fetchBool("fl8");
                    pkgStatus.fl9 = s.fetchBool("fl9");
                    pkgStatus.fl10 = s.fetchBool("fl10");
                    pkgStatus.fl14 = s.fetchBool("fl14");
                }

                s.Close();
            }

            return retval;
        }

		/// <summary>
		/// Appends every row of the status table to StatusCodes, which must already exist. Blank
		/// codes are stored as three spaces so they match the default set in GetPkgStatus.
		/// </summary>
		public static void LoadStatusCodes()
		{
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM status");
			while(s.Read())
			{
				PkgStatus pStatus = new PkgStatus();
				pStatus.Code = s.fetch("statuscode");
				if(pStatus.Code.Trim() == "") pStatus.Code = "   ";
				pStatus.Desc = s.fetch("statusmsg");
				pStatus.Beeps = s.fetch("beeps");
				StatusCodes.Add(pStatus);
			}
			s.Close();
		}
		
		/// <summary>
		/// Position of the first PkgStatus with an exactly equal code, or -1 if none matches.
		/// </summary>
		public static int FindStatusIndex(string statusCode)
		{
            int retval = -1;
            for (int i = 0; i < StatusCodes.Count; i++)
            {
                PkgStatus aStatus = (PkgStatus)StatusCodes[i];
				if(aStatus.Code == statusCode)
				{
					retval = i;
					break;
				}
			}
			return retval;
		}

		/// <summary>
		/// Description of the first matching code, or "" when there is none.
		/// </summary>
		public static string FindStatusDesc(string statusCode)
		{
			string retval = "";

			foreach (PkgStatus aStatus in StatusCodes)
			{
				if(aStatus.Code == statusCode)
				{
					retval = aStatus.Desc;
					break;
				}
			}
			return retval;
		}

        /// <summary>
        /// Shows a package's status as two list lines and plays its beep pattern, returning the
        /// status description. It returns "" when the code is unknown or when Smart and Security
        /// are off; in that case only the tracking number is shown with a success sound.
        /// </summary>
        public static string UpdatePkgStatus(ListBox lst, XmlCurrentStatus pkgStat)
        {
            string retval = "";
            lst.Items.Clear();
            if (MyAppSettings.Default.SmartEnabled && MyAppSettings.Default.Security)
            {
                int index = Global.FindStatusIndex(pkgStat.status);
                if (index >= 0)
                {
                    PkgStatus aStatus = (PkgStatus)StatusCodes[index];
                    PlayBeep(aStatus.Beeps.Trim());
                    // A suffix is chosen from the flags and shape. Numbers of 11 characters
                    // starting 'B', or 12 starting "SC", show INTERNAL. Otherwise fl14 with fl3
                    // shows SEC and fl14 alone shows SEC1, fl3 alone shows SEC2, and with neither
                    // flag the number shows bare.
                    if (pkgStat.fl14)
                    {
                        if (((pkgStat.trkNum.Length == 11) && (pkgStat.trkNum[0] == 'B')) ||
                            ((pkgStat.trkNum.Length == 12) && (pkgStat.trkNum.Substring(0, 2) == "SC")))
                        {
                            lst.Items.Add(pkgStat.trkNum + "    INTERNAL");
                        }
                        else
                        {
                            if (pkgStat.fl3)
                            {
                                lst.Items.Add(pkgStat.trkNum + "    SEC");
                            }
                            else
                            {
                                lst.Items.Add(pkgStat.trkNum + "    SEC1");
                            }
                        }
                    }
                    else
                    {
                        if (pkgStat.fl3)
                        {
                            lst.Items.Add(pkgStat.trkNum + "    SEC2");
                        }
                        else
                        {
                            lst.Items.Add(pkgStat.trkNum);
                        }
                    }
                    lst.Items.Add(pkgStat.reason + "    " + pkgStat.status + "    " + aStatus.Desc);
                    retval = aStatus.Desc;
                }
                else
                {
                    lst.Items.Add(pkgStat.trkNum);
                    lst.Items.Add(pkgStat.reason + "    " + pkgStat.status);
                }
            }
            else
            {
                PlayAlarm(SoundTypes.SUCCESS);
                lst.Items.Add(pkgStat.trkNum);
            }
            return retval;
        }

		/// <summary>
		/// Returns every sorttype in the sorts table; the query does not filter by sortDate.
		/// </summary>
		public static ArrayList GetSortTypes(DateTime sortDate)
		{
			ArrayList sorts = new ArrayList();
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT sorttype FROM sorts");
			while(s.Read())
			{
				sorts.Add(s.fetch("sorttype"));
			}
			s.Close();
			return sorts;
		}

		#endregion

		#region Network
		/// <summary>
		/// Raises the pending flags when unsent local data exists; it never lowers them. Package
		/// tables are checked in order pkgs, ipkgs, wpkgs, epkgs, rpkgs, and checking stops at the
		/// first table with a row.
		/// </summary>
		public static void CheckPendingData()
		{

			SqlStmt s = new SqlStmt();

			if(!PendingUlds)
			{
				// A ULD is pending when it was made locally (srv=0) or has been closed.
				s.Execute("SELECT * FROM uld WHERE (srv=0) OR (closeuld=1)");
				if(s.Read())
					PendingUlds = true;
			}

			if(!PendingPkgs)
			{
				s.Execute("SELECT * FROM pkgs");
				if(s.Read())
					PendingPkgs = true;
			}

			if(!PendingPkgs)
			{
				s.Execute("SELECT * FROM ipkgs");
				if(s.Read())
					PendingPkgs = true;
			}

			if(!PendingPkgs)
			{
				s.Execute("SELECT * FROM wpkgs");
				if(s.Read())
					PendingPkgs = true;
			}

			if(!PendingPkgs)
			{
				s.Execute("SELECT * FROM epkgs");
				if(s.Read())
					PendingPkgs = true;
			}

			if(!PendingPkgs)
			{
				s.Execute("SELECT * FROM rpkgs");
				if(s.Read())
					PendingPkgs = true;
			}

			s.Close();
		}

		/// <summary>
		/// Fetches sort types and replaces the local list when the reply reports success. Returns
		/// false only when no reply arrived after both attempts; a reply with success false still
		/// returns true and leaves the table untouched.
		/// </summary>
		public static bool WS_GetSortList()
		{
			bool retval = true;
			GetSortTypesResponse reply = null;
			const int MAX_RETRIES = 2;

			for (int i=0; i<MAX_RETRIES; i++)
			{ 
				try
				{
					GetSortTypesRequest request = new GetSortTypesRequest();

                    request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName = GetRegDeviceID();
					request.userName = MyAppSettings.Default.UserName;
					request.location = MyAppSettings.Default.Location;
                    request.key = MyAppSettings.Default.TODKey;
					reply = webService.GetSortTypes(request);
				}
				catch(Exception) {}

				// A retry happens only when the call threw, because any reply, even an
				// unsuccessful one, ends the loop.
				if (reply != null) break;
			}
			
			if (reply == null)
				retval = false;
			else
				if(reply.success)
					UpdateSorts(reply.sortType);

			return retval;
		}

		/// <summary>
		/// Downloads load plans into mvmt, then refreshes sort types; the wait cursor is shown
		/// throughout. Returns false when no reply arrived or the sort fetch failed. The reply is
		/// also handed back through the ref parameter.
		/// </summary>
		public static bool WS_GetMovements(ref GetLoadPlansResponse reply)
		{
			//Mouse hourglass pointer
			Cursor.Current = Cursors.WaitCursor;

			bool retval = true;

			const int MAX_RETRIES = 2;

			for (int i=0; i<MAX_RETRIES; i++)
			{ 
				try
				{
					GetLoadPlansRequest request = new GetLoadPlansRequest();

                    request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName = GetRegDeviceID();
					request.userName = MyAppSettings.Default.UserName;
					request.location = MyAppSettings.Default.Location;
					request.key = MyAppSettings.Default.TODKey;
					reply = webService.GetLoadPlans(request);
				}
				catch(Exception) {}

				if (reply != null) break;
			}
			
			if (reply == null)
				retval = false;
			else
				if(reply.success)
					UpdateMvmt(reply.loadPlans);

			// The sort list is fetched only after load plans got a reply, and its result becomes
			// the overall result.
			if(retval)
				retval = WS_GetSortList();

			Cursor.Current = Cursors.Default;

			return retval;
		}

        /// <summary>
        /// Pulls status changes page by page, each request asking for records above the highest
        /// local change id. Each page with records is inserted, which raises that id for the next
        /// request. Paging goes on while a page holds 499 or more records. msg gets either an error
        /// text or, by default, the count received.
        /// </summary>
        public static bool GetCurrentStatus(ref string msg, bool backThread)
        {
            bool retval = true;
            int recvCount = 0;
            CurrentStatusRequest request;
            CurrentStatusResponse reply;

            do
            {
                request = new CurrentStatusRequest();
                reply = null;

                request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
                request.deviceName = GetRegDeviceID();
                request.location = MyAppSettings.Default.Location;
                request.userName = MyAppSettings.Default.UserName;
                request.key = MyAppSettings.Default.TODKey;
                // Re-read every pass, so each page continues from the records the previous page
                // inserted.
                request.highest = GetLastChangeID(backThread);

                // Two attempts per page; msg is reset each attempt so only the last exception text
                // is kept.
                for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                {
                    msg = "";
                    try
                    {
                        webService.RaiseGPRSConnection();
                        reply = webService.CurrentStatus(request);
                    }
                    catch (Exception e)
                    {
                        msg = "Exception! " + e.Message;
                    }

                    if (reply != null) break;
                }

                // No reply is the only case that returns false; a rejected reply sets msg but
                // still returns true.
                if (reply == null)
                {
                    retval = false;
                    break;
                }
                else if (!reply.success)
                {
                    msg = ScanLink.Properties.Resources.msgErrorReply + reply.msgName;
                    break;
                }
                else if (reply.currentStatuses == null)
                {
                    break;
                }
                else if (reply.currentStatuses.Length > 0)
                {
                    UpdateCurrentStatus(reply.currentStatuses, backThread);
                    recvCount += reply.currentStatuses.Length;
                }
            }
            while (reply.currentStatuses.Length >= 499);

            // A page count, e.g. 499 + 120 becomes "619 status records received", but only when no
            // error text was set.
            if (msg.Length == 0)
                msg = recvCount.ToString() + " status records received";

            return retval;
        }

		/// <summary>
		/// Reads up to MAX_BATCH queued scans from the table named scantype + "pkgs", oldest first,
		/// adding each scan to list and its row id to ids at the same index. The status column
		/// depends on the type: statuscode for i and r, exceptcode for e, scancode for s.
		/// </summary>
		public static void LoadScanBatch(string scantype, ref ArrayList list, ref ArrayList ids)
		{
			//scanTypes: i - inbound scan; e - exception; s - security scan; r - warehouse out scan;
			string statusCol = "";
			switch(scantype)
			{
				case "i": case "r":
					statusCol = "statuscode";
					break;
				case "e":
					statusCol = "exceptcode";
					break;
				case "s":
					statusCol = "scancode";
					break;
			}
			SqlStmt s = new SqlStmt();
			// id is the tiebreaker, so scans with the same eventtime keep their insert order.
			s.Execute("SELECT * FROM " + scantype + "pkgs ORDER BY eventtime, id");

			ScanData scan;
			while(s.Read())
			{
				if(list.Count == Const.MAX_BATCH)
					break;
				scan = new ScanData();
				scan.Item = s.fetch("tracknum");
                scan.statusCode = s.fetchFull(statusCol);
				scan.SortType = s.fetch("sorttype");
				scan.SortDate = s.fetchDateTime("sortdate");
				scan.EventTime = s.fetchDateTime("eventtime");
				list.Add(scan);
				ids.Add(s.fetchInt("id"));
			}
			s.Close();
		}

		/// <summary>
		/// File variant of the batch load: each tab-separated line holds item, status, sort type,
		/// sort date as yyyyMMdd and event time as yyyyMMddHHmmss. The line's offset is kept so a
		/// successful send can delete exactly those lines. Reading stops at MAX_BATCH, i.e. 50
		/// scans.
		/// </summary>
		public static void LoadScanBatch(string scantype, ref ArrayList list)
		{
			//scanTypes: i - inbound scan; e - exception; s - security scan; r - warehouse out scan;
			string fName = "";
			switch(scantype)
			{
				case "i":
					fName = "inbound.txt";
					break;
				case "e":
					fName = "exc.txt";
					break;
				case "s":
					fName = "sec.txt";
					break;
				case "r":
					fName = "who.txt";
					break;
			}

			NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil(fName);
			fu.Seek(0, SeekOrigin.Begin);

			ScanData scan;
			string str;
			int offset;
			string[] flds;
			while(fu.NextString(out str, out offset))
			{
				// The fixed-width date fields are split by position, e.g. "20240315" gives year
				// 2024, month 3, day 15.
				flds = str.Split('\t');
				scan = new ScanData();
				scan.Item = flds[0];
				scan.statusCode = flds[1];
				scan.SortType = flds[2];
				scan.SortDate = new System.DateTime(
					Global.atoi(flds[3].Substring(0, 4)),
					Global.atoi(flds[3].Substring(4, 2)),
					Global.atoi(flds[3].Substring(6, 2)));
				scan.EventTime = new System.DateTime(
					Global.atoi(flds[4].Substring(0, 4)),
					Global.atoi(flds[4].Substring(4, 2)),
					Global.atoi(flds[4].Substring(6, 2)),
					Global.atoi(flds[4].Substring(8, 2)),
					Global.atoi(flds[4].Substring(10, 2)),
					Global.atoi(flds[4].Substring(12, 2)));
				scan.offset = offset;
				list.Add(scan);
				if(list.Count == Const.MAX_BATCH)
					break;
			}
			fu.Close();
		}

		/// <summary>
		/// Loads warehouse scans in location order and stops at the first change of location or at
		/// MAX_BATCH, so one batch always holds a single warehouse location.
		/// </summary>
		public static void LoadWarehouseBatch(ref ArrayList list, ref ArrayList ids)
		{
			string lastloc = "";
			SqlStmt s = new SqlStmt();
			s.Execute("SELECT * FROM wpkgs ORDER BY whslocation, eventtime, id");
			while(s.Read())
			{
				// The check runs before the row is added, so the first row of the next location is
				// left for the next batch.
				if(((lastloc != s.fetch("whslocation")) && (list.Count > 0)) ||
					(list.Count == Const.MAX_BATCH))
					break;
				
				lastloc = s.fetch("whslocation");
				WhsData scan = new WhsData();
				scan.Item = s.fetch("tracknum");
				scan.WhsLocation = s.fetch("whslocation");
				scan.statusCode = s.fetchFull("statuscode");
				scan.SortType = s.fetch("sorttype");
				scan.SortDate = s.fetchDateTime("sortdate");
				scan.EventTime = s.fetchDateTime("eventtime");
				list.Add(scan);
                ids.Add(s.fetchInt("id"));
			}
			s.Close();
		}

		/// <summary>
		/// File variant with location as the second field and shifted date columns; it stops at a
		/// location change or at MAX_BATCH like the table version.
		/// </summary>
		public static void LoadWarehouseBatch(ref ArrayList list)
		{
			string lastloc = "";

			NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("whs.txt");
			fu.Seek(0, SeekOrigin.Begin);

			WhsData scan;
			string str;
			int offset;
			string[] flds;

			while(fu.NextString(out str, out offset))
			{
				flds = str.Split('\t');
				if(((lastloc != flds[1]) && (list.Count > 0)) ||
					(list.Count == Const.MAX_BATCH))
					break;
				
				lastloc = flds[1];
				scan = new WhsData();
				scan.Item = flds[0];
				scan.WhsLocation = flds[1];
				scan.statusCode = flds[2];
				scan.SortType = flds[3];
				scan.SortDate = new System.DateTime(
					Global.atoi(flds[4].Substring(0, 4)),
					Global.atoi(flds[4].Substring(4, 2)),
					Global.atoi(flds[4].Substring(6, 2)));
				scan.EventTime = new System.DateTime(
					Global.atoi(flds[5].Substring(0, 4)),
					Global.atoi(flds[5].Substring(4, 2)),
					Global.atoi(flds[5].Substring(6, 2)),
					Global.atoi(flds[5].Substring(8, 2)),
					Global.atoi(flds[5].Substring(10, 2)),
					Global.atoi(flds[5].Substring(12, 2)));
				scan.offset = offset;
				list.Add(scan);
			}
			fu.Close();
		}

		/// <summary>
		/// Sends warehouse scans as one request. The result signals failure: false means the server
		/// accepted the batch, and true means it rejected it or no reply came, with errMsg
		/// explaining. On acceptance outside batch mode, the sent lines are removed from whs.txt by
		/// their offsets and the file is truncated.
		/// </summary>
		public static bool SendWarehouseBatch(ArrayList list, bool batchMode, ref string errMsg)
		{
			bool retval = false;
			int i = 0;

			XmlWhseEvent[] events = new XmlWhseEvent[list.Count];
			foreach(WhsData we in list)
			{
				events[i] = new XmlWhseEvent();
				events[i].sortDate = new XmlDate();
				events[i].sortDate.year = we.SortDate.Year;
				events[i].sortDate.month = we.SortDate.Month;
				events[i].sortDate.day = we.SortDate.Day;
				events[i].sortType = we.SortType;
				events[i].statusCode = we.statusCode;
				events[i].item = we.Item;
				events[i].whseLoc = we.WhsLocation;
				events[i].time = new XmlDateTime();
				events[i].time.year = we.EventTime.Year;
				events[i].time.month = we.EventTime.Month;
				events[i].time.day = we.EventTime.Day;
				events[i].time.hour = we.EventTime.Hour;
				events[i].time.minute = we.EventTime.Minute;
				events[i].time.second = we.EventTime.Second;
				i++;
			}

			WhseScanResponse response = null;
			
			WhseScanRequest request = new WhseScanRequest();

			const int MAX_RETRIES = 2;
			int retries = 1;
			// Batch mode gets two attempts and interactive mode one, and only an exception causes
			// a retry.
			if(batchMode)
				retries = MAX_RETRIES;

			for(i = 0; i < retries; i++)
			{ 
				errMsg = "";
				try
				{
					request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName =GetRegDeviceID();
					request.location = MyAppSettings.Default.Location;
					request.userName = MyAppSettings.Default.UserName;
                    request.key = MyAppSettings.Default.TODKey;
  					request.scans = events;

                    webService.RaiseGPRSConnection();
                    response = webService.WhseScan(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}
				// Any reply ends the loop; a rejection also fills errMsg with the server's message
				// name.
				if (response != null)
				{
					retval = !response.success;
					if(response.success)
						break;
					errMsg = "Error! " + response.msgName;
					break;
				}
			}
			// File cleanup happens only outside batch mode, where the scans came from the text
			// file and have offsets.
			if (response != null)
			{
				if (response.success && !batchMode)
				{
					NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("whs.txt");
					foreach (WhsData we in list)
						fu.Delete(we.offset);
					fu.Truncate();
					fu.Close();
				}
			}
			else
				retval = true;

			return retval;
		}

		/// <summary>
		/// Same send pattern for inbound scans: true means failure. On acceptance outside batch
		/// mode the sent lines are removed from inbound.txt.
		/// </summary>
		public static bool SendInboundBatch(ArrayList list, bool batchMode, ref string errMsg)
		{
			bool retval = false;
			int i = 0;

			XmlScanEvent[] events = new XmlScanEvent[list.Count];
			foreach(ScanData sd in list)
			{
				events[i] = new XmlScanEvent();
				events[i].sortDate = new XmlDate();
				events[i].sortDate.year = sd.SortDate.Year;
				events[i].sortDate.month = sd.SortDate.Month;
				events[i].sortDate.day = sd.SortDate.Day;
				events[i].sortType = sd.SortType;
				events[i].statusCode = sd.statusCode;
				events[i].item = sd.Item;
				events[i].time = new XmlDateTime();
				events[i].time.year = sd.EventTime.Year;
				events[i].time.month = sd.EventTime.Month;
				events[i].time.day = sd.EventTime.Day;
				events[i].time.hour = sd.EventTime.Hour;
				events[i].time.minute = sd.EventTime.Minute;
				events[i].time.second = sd.EventTime.Second;
				i++;
			}

			ScanResponse response = null;
			
			ScanRequest request = new ScanRequest();

			const int MAX_RETRIES = 2;
			int retries = 1;
			if(batchMode)
				retries = MAX_RETRIES;

			for(i = 0; i < retries; i++)
			{ 
				errMsg = "";
				try
				{
					request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName =GetRegDeviceID();
					request.location = MyAppSettings.Default.Location;
					request.userName = MyAppSettings.Default.UserName;
                    request.key = MyAppSettings.Default.TODKey;
  					request.scans = events;

                    webService.RaiseGPRSConnection();
                    response = webService.Scan(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}
				if (response != null)
				{
					retval = !response.success;
					if(response.success)
						break;
					errMsg = "Error! " + response.msgName;
					break;
				}
			}
			if (response != null)
			{
				if (response.success && !batchMode)
				{
					NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("inbound.txt");
					foreach (ScanData sd in list)
						fu.Delete(sd.offset);
					fu.Truncate();
					fu.Close();
				}
			}
			else
				retval = true;

			return retval;
		}

		/// <summary>
		/// Same send pattern for exception scans, posted with XcpScan and cleaned from exc.txt;
		/// true means failure.
		/// </summary>
		public static bool SendExceptionBatch(ArrayList list, bool batchMode, ref string errMsg)
		{
			bool retval = false;
			int i = 0;

			XmlXcpEvent[] events = new XmlXcpEvent[list.Count];
			foreach(ScanData sd in list)
			{
				events[i] = new XmlXcpEvent();
				events[i].sortDate = new XmlDate();
				events[i].sortDate.year = sd.SortDate.Year;
				events[i].sortDate.month = sd.SortDate.Month;
				events[i].sortDate.day = sd.SortDate.Day;
				events[i].sortType = sd.SortType;
				events[i].statusCode = sd.statusCode;
				events[i].item = sd.Item;
				// The shipper is characters 2 to 7 of a valid 18-character 1Z number, e.g. "1Z" +
				// "ABC123" + ... gives "ABC123"; any other item sends "000000".
				string shipper = "000000";
				if((sd.Item.Substring(0, 2) == "1Z") &&
					(sd.Item.Length == 18) &&
					(Global.DALSALORCheckSum(sd.Item)))
					shipper = sd.Item.Substring(2,6);
				events[i].shipper = shipper;
				events[i].remark = "N/A";
				events[i].time = new XmlDateTime();
				events[i].time.year = sd.EventTime.Year;
				events[i].time.month = sd.EventTime.Month;
				events[i].time.day = sd.EventTime.Day;
				events[i].time.hour = sd.EventTime.Hour;
				events[i].time.minute = sd.EventTime.Minute;
				events[i].time.second = sd.EventTime.Second;
				i++;
			}

			XcpScanResponse response = null;
			
			XcpScanRequest request = new XcpScanRequest();

			const int MAX_RETRIES = 2;
			int retries = 1;
			if(batchMode)
				retries = MAX_RETRIES;

			for(i = 0; i < retries; i++)
			{ 
				errMsg = "";
				try
				{
					request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName =GetRegDeviceID();
					request.location = MyAppSettings.Default.Location;
					request.userName = MyAppSettings.Default.UserName;
                    request.key = MyAppSettings.Default.TODKey;
  					request.scans = events;

                    webService.RaiseGPRSConnection();
                    response = webService.XcpScan(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}
				if (response != null)
				{
					retval = !response.success;
					if(response.success)
						break;
					errMsg = "Error! " + response.msgName;
					break;
				}
			}
			if (response != null)
			{
				if (response.success && !batchMode)
				{
					NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("exc.txt");
					foreach (ScanData sd in list)
						fu.Delete(sd.offset);
					fu.Truncate();
					fu.Close();
				}
			}
			else
				retval = true;

			return retval;
		}

		/// <summary>
		/// Same send pattern for security scans; the scan's status goes out as scanCode and sent
		/// lines are removed from sec.txt. True means failure.
		/// </summary>
		public static bool SendSecurityBatch(ArrayList list, bool batchMode, ref string errMsg)
		{
			bool retval = false;
			int i = 0;

			XmlClearEvent[] events = new XmlClearEvent[list.Count];
			foreach(ScanData sd in list)
			{
				events[i] = new XmlClearEvent();
				events[i].sortDate = new XmlDate();
				events[i].sortDate.year = sd.SortDate.Year;
				events[i].sortDate.month = sd.SortDate.Month;
				events[i].sortDate.day = sd.SortDate.Day;
				events[i].sortType = sd.SortType;
				// This request type names the field scanCode rather than statusCode.
				events[i].scanCode = sd.statusCode;
				events[i].item = sd.Item;
				events[i].time = new XmlDateTime();
				events[i].time.year = sd.EventTime.Year;
				events[i].time.month = sd.EventTime.Month;
				events[i].time.day = sd.EventTime.Day;
				events[i].time.hour = sd.EventTime.Hour;
				events[i].time.minute = sd.EventTime.Minute;
				events[i].time.second = sd.EventTime.Second;
				i++;
			}

			ClearScanResponse response = null;
			
			ClearScanRequest request = new ClearScanRequest();

			const int MAX_RETRIES = 2;
			int retries = 1;
			if(batchMode)
				retries = MAX_RETRIES;

			for(i = 0; i < retries; i++)
			{ 
				errMsg = "";
				try
				{
					request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName =GetRegDeviceID();
					request.location = MyAppSettings.Default.Location;
					request.userName = MyAppSettings.Default.UserName;
                    request.key = MyAppSettings.Default.TODKey;
					request.scans = events;

                    webService.RaiseGPRSConnection();
                    response = webService.ClearScan(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}
				if (response != null)
				{
					retval = !response.success;
					if(response.success)
						break;
					errMsg = "Error! " + response.msgName;
					break;
				}
			}
			if (response != null)
			{
				if (response.success && !batchMode)
				{
					NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("sec.txt");
					foreach (ScanData sd in list)
						fu.Delete(sd.offset);
					fu.Truncate();
					fu.Close();
				}
			}
			else
				retval = true;

			return retval;
		}

		/// <summary>
		/// Same send pattern for warehouse-out scans, posted with WhseOutScan and cleaned from
		/// who.txt; true means failure.
		/// </summary>
		public static bool SendWhsOutBatch(ArrayList list, bool batchMode, ref string errMsg)
		{
			bool retval = false;
			int i = 0;

			XmlScanEvent[] events = new XmlScanEvent[list.Count];
			foreach(ScanData sd in list)
			{
				events[i] = new XmlScanEvent();
				events[i].sortDate = new XmlDate();
				events[i].sortDate.year = sd.SortDate.Year;
				events[i].sortDate.month = sd.SortDate.Month;
				events[i].sortDate.day = sd.SortDate.Day;
				events[i].sortType = sd.SortType;
				events[i].statusCode = sd.statusCode;
				events[i].item = sd.Item;
				events[i].time = new XmlDateTime();
				events[i].time.year = sd.EventTime.Year;
				events[i].time.month = sd.EventTime.Month;
				events[i].time.day = sd.EventTime.Day;
				events[i].time.hour = sd.EventTime.Hour;
				events[i].time.minute = sd.EventTime.Minute;
				events[i].time.second = sd.EventTime.Second;
				i++;
			}

			WhseOutScanResponse response = null;
			
			WhseOutScanRequest request = new WhseOutScanRequest();

			const int MAX_RETRIES = 2;
			int retries = 1;
			if(batchMode)
				retries = MAX_RETRIES;

			for(i = 0; i < retries; i++)
			{ 
				errMsg = "";
				try
				{
					request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName =GetRegDeviceID();
					request.location = MyAppSettings.Default.Location;
					request.userName = MyAppSettings.Default.UserName;
                    request.key = MyAppSettings.Default.TODKey;
  					request.scans = events;

                    webService.RaiseGPRSConnection();
                    response = webService.WhseOutScan(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}
				if (response != null)
				{
					retval = !response.success;
					if(response.success)
						break;
					errMsg = "Error! " + response.msgName;
					break;
				}
			}
			if (response != null)
			{
				if (response.success && !batchMode)
				{
					NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("who.txt");
					foreach (ScanData sd in list)
						fu.Delete(sd.offset);
					fu.Truncate();
					fu.Close();
				}
			}
			else
				retval = true;

			return retval;
		}

		/// <summary>
		/// Pulls the location's config map and copies four known keys into the app settings. A
		/// value counts as true when it equals "true" in any letter case, unknown keys are ignored,
		/// and settings are saved only after a successful reply.
		/// </summary>
		private static void GetConfigParams()
		{
			LocationCfgResponse reply = null;
			const int MAX_RETRIES = 2;

			for (int i = 0; i < MAX_RETRIES; i++)
			{
				try
				{
					LocationCfgRequest request = new LocationCfgRequest();
					request.key = MyAppSettings.Default.TODKey;
                    request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName = GetRegDeviceID();
					request.userName = MyAppSettings.Default.UserName;
					request.location = MyAppSettings.Default.Location;
					reply = webService.LocationCfg(request);
				}
				catch (Exception) { }

				if (reply != null)
					break;
			}

			if (!((reply == null) || (!reply.success)))
			{
				foreach (XmlMapItem mapItem in reply.mapItems)
				{
					if (mapItem.key == "Security")
						MyAppSettings.Default.Security = (mapItem.value.ToLower() == "true");
					if (mapItem.key == "DeleteULD")
						MyAppSettings.Default.DeleteULD = (mapItem.value.ToLower() == "true");
					if (mapItem.key == "GPRSEnabled")
						MyAppSettings.Default.GPRSEnabled = (mapItem.value.ToLower() == "true");
					if (mapItem.key == "Inbound")
						MyAppSettings.Default.Inbound = (mapItem.value.ToLower() == "true");
				}
				MyAppSettings.Default.Save();
			}
		}

		/// <summary>
		/// Checks for a new version at most once per day unless ignoreDate is set, and only on
		/// commissioned devices. It refreshes config first, then asks the update service. A
		/// returned package is written to disk, the updater is launched, SendUld is stopped and the
		/// app exits.
		/// </summary>
		public static void CheckForUpdate(bool ignoreDate)
		{
			TimeSpan ts = DateTime.Today.Subtract(MyAppSettings.Default.LastCheckForUpdate);
			// TotalDays counts whole days since the last recorded check, e.g. yesterday gives 1,
			// which triggers a check.
			if((ts.TotalDays >= 1) || (ignoreDate))
			{
				if(MyAppSettings.Default.Commissioned)
				{
					Cursor.Current = Cursors.WaitCursor;
					GetConfigParams();
					UpdateResponse reply = null;
					const int MAX_RETRIES = 2;
        
					for (int i=0; i<MAX_RETRIES; i++)
					{ 
						try
						{
							UpdateRequest request = new UpdateRequest();
							request.key = MyAppSettings.Default.TODKey;
							request.locCode = MyAppSettings.Default.Location;
							reply = webTODService.Update(request); 
						}
						catch(Exception) {}

						if (reply != null) break;
					}
					Cursor.Current = Cursors.Default;
					if((reply != null) && reply.success)
					{
						// With ignoreDate the new check date is set in memory only and not saved.
						MyAppSettings.Default.LastCheckForUpdate = System.DateTime.Today;
						if(!ignoreDate)
							MyAppSettings.Default.Save();
					}

					if((reply != null) && (reply.update != null) && (false != reply.success))
					{
						bool OK = true;
						byte[] updateCode = reply.update;
						FileStream fs = null;
						try
						{
							// The package is written under a .tmp name and then renamed to .cab,
							// so a .cab file appears only after the whole write succeeded; any
							// older .cab is deleted first.
							string cabFile = string.Format("{0}CYNENIA.tmp", Const.RCV_DIR);
							fs = new FileStream(cabFile, FileMode.Create);
							fs.Write(updateCode, 0, updateCode.Length);
							fs.Close();
							// change CYNENIA.tmp to CYNENIA.cab
							string cabFile2 = System.IO.Path.ChangeExtension(cabFile, ".cab");
							if(File.Exists(cabFile2))
								File.Delete(cabFile2);
							File.Move(cabFile, cabFile2);
						}
						catch(Exception) 
						{
							if(fs != null)
								fs.Close();
							OK = false;
						}
						if(OK)
						{
							// The updater is started from the application's own folder before this
							// process shuts down.
							CreateProcess(string.Format(@"{0}\TundraUpdate.exe",
								NorleRio.FileUtil.ApplicationPath()), "");
							if(SendUld != null)
							{
								Cursor.Current = Cursors.WaitCursor;
								SendUld.ShutDown();
								Cursor.Current = Cursors.Default;
							}
							Application.Exit();
						}
					}
				}
			}
		}

		/// <summary>
		/// Same as the other WS_GetMovements overload, except errMsg also receives the last
		/// exception text.
		/// </summary>
		public static bool WS_GetMovements(ref GetLoadPlansResponse reply, ref string errMsg)
		{
			//Mouse hourglass pointer
			Cursor.Current = Cursors.WaitCursor;

			bool retval = true;

			const int MAX_RETRIES = 2;

			for (int i=0; i<MAX_RETRIES; i++)
			{ 
				errMsg = "";
				try
				{
					GetLoadPlansRequest request = new GetLoadPlansRequest();

                    request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
					request.deviceName = GetRegDeviceID();
					request.userName = MyAppSettings.Default.UserName;
					request.location = MyAppSettings.Default.Location;
					request.key = MyAppSettings.Default.TODKey;
					reply = webService.GetLoadPlans(request);
				}
				catch(Exception e) 
				{
					errMsg = "Exception! " + e.Message;
				}

				if (reply != null) break;
			}
			
			if (reply == null)
				retval = false;
			else
				if(reply.success)
					UpdateMvmt(reply.loadPlans);

			if(retval)
				retval = WS_GetSortList();

			Cursor.Current = Cursors.Default;

			return retval;
		}

		/// <summary>
		/// Pings the service with the given location and user. Returns false only when no reply
		/// came; a rejected ping returns true with errMsg set. Two known network errors are
		/// replaced by a resource message.
		/// </summary>
		public static bool WS_CheckConnection(string sLocation, string sUserName, ref string errMsg)
		{
			Cursor.Current = Cursors.WaitCursor;

			bool retval = true;
			PingResponse pingResp = null;
			const int MAX_RETRIES = 2;
			errMsg = "";

			for (int i=0; i<MAX_RETRIES; i++)
			{ 
				errMsg = "";
				try
				{
					PingRequest request = new PingRequest();
                    request.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();

					request.deviceName = GetRegDeviceID();
					request.key = MyAppSettings.Default.TODKey;
					request.location = sLocation;
					request.userName = sUserName;
                    webService.RaiseGPRSConnection();
					pingResp = webService.Ping(request);

				}
				catch(Exception e) 
				{
					// These two exact messages, compared trimmed and upper-cased, are what get the
					// resource message; every other exception is shown raw.
					if((e.Message.ToUpper().Trim().Equals("THE REMOTE NAME COULD NOT BE RESOLVED"))
						||
						(e.Message.ToUpper().Trim().Equals("COULD NOT ESTABLISH CONNECTION TO NETWORK.")))
					{
						errMsg = ScanLink.Properties.Resources.msgFailedWebServiceCall;
					}
					else
					{
						errMsg = "Exception! " + e.Message;
					}
				}
				if (pingResp != null) break;
			}

			// The second null test in the else branch is always true there; success false only
			// fills errMsg.
			if (pingResp == null)
				retval = false;
			else
				if((pingResp != null) && (false == pingResp.success))
			{
				errMsg = "Error! " + pingResp.msgName;
			}

			Cursor.Current = Cursors.Default;

			return retval;
		}
		
		
		#endregion

		#region configuration
		/// <summary>
		/// Points both proxies at the configured URLs; both must be assigned first.
		/// </summary>
		public static void LoadConfig()
		{

            webService.Url = MyAppSettings.Default.URL;
  			webTODService.Url = MyAppSettings.Default.TODurl;
		}

		#endregion

        #region instance handling

        /// <summary>
        /// Raises the form by making it topmost briefly, holding for 500 ms on the calling thread,
        /// then clearing TopMost so it does not stay above other windows.
        /// </summary>
        public static void FormBringToFront(Form frm)
        {
            frm.TopMost = true;
            frm.BringToFront();
            frm.Focus();
            System.Threading.Thread.Sleep(500);
            frm.TopMost = false;
        }

        // Disallow more than one instance if given mask
        [DllImport("coredll.dll", SetLastError = true)]
        public extern static IntPtr CreateMutex(IntPtr lpMutexAttributes, bool InitialOwner, string MutexName);

        [DllImport("coredll.dll", SetLastError = true)]
        public extern static bool ReleaseMutex(IntPtr hMutex);

        // Activate the given window if another instance of this application is running
        [DllImport("coredll.dll")]
        internal static extern int SetForegroundWindow(IntPtr hWnd);

        [DllImport("coredll.dll")]
        private static extern bool SetWindowPos(IntPtr hwnd, int hwnd2, int x, int y, int cx, int cy, int uFlags);

        /// <summary>
        /// Creates or opens a named mutex with the app name. Error 183 after the call means another
        /// instance created it first, so this returns true. A null handle throws with the error
        /// code in hex.
        /// </summary>
        public static bool IsInstanceRunning(string appName)
        {
            IntPtr handle = CreateMutex(IntPtr.Zero, true, appName);
            if (handle == IntPtr.Zero)
                throw new System.ApplicationException("Failure creating mutex: " + Marshal.GetLastWin32Error().ToString("X"));
            if (Marshal.GetLastWin32Error() == NATIVE_ERROR_ALREADY_EXISTS)
                return true;
            else
                return false;
        }

        /// <summary>
        /// If another instance holds the mutex, its main window is brought forward and sized to the
        /// screen, and true is returned. The window title is "DALSALOR" plus a suffix chosen from
        /// the install folder.
        /// </summary>
        public static bool RestoreRunningInstance()
        {
            bool success = false;
            string appName = System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.ToLower());

            if (IsInstanceRunning(appName))
            {
                string sysStr = "";
                // Each of the four suffixes is matched by either of two install folders, compared
                // without regard to case; an unknown folder leaves the suffix empty.
                if (NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\APPLICATION\\CYNENIA" ||
                    NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\IPSM\\CYNENIA")
                {
                    sysStr = "CYNENIA";
                }
                else if (NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\APPLICATION\\TPD" ||
                    NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\IPSM\\TPD")
                {
                    sysStr = "TPD";
                }
                else if (NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\APPLICATION\\TPDR" ||
                    NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\IPSM\\TPDR")
                {
                    sysStr = "RETAIL";
                }
                else if (NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\APPLICATION\\TFF" ||
                    NorleRio.FileUtil.ApplicationPath().ToUpper() == "\\IPSM\\TFF")
                {
                    sysStr = "TFF";
                }

                // The call still returns true when no window with that title is found.
                IntPtr hWnd = DbFunc.FindWindow(null, string.Format("DALSALOR {0}", sysStr));
                if (hWnd != IntPtr.Zero)
                {
                    Global.SetForegroundWindow(hWnd);
                    // Width and height come from the primary screen, so the window fills the
                    // display.
                    Global.SetWindowPos(hWnd, 0, 0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, 64 /* show window */);
                }

                success = true;
            }
            return success;
        }

        /// <summary>
        /// Counts running processes with this app's file name and, if there are several, kills them
        /// in list order until the count is down to one. Which instance survives depends only on
        /// enumeration order.
        /// </summary>
        public static void KillExistingInstance()
        {
            // detect and remove any multiple instances
            NorleRio.Process[] processes = NorleRio.Process.GetProcesses();
            string appName = System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.ToLower());
            int count = 0;

            foreach (NorleRio.Process dp in processes)
            {
                if (dp.ProcessName.ToLower() == appName)
                {
                    count++;
                }
            }

            if (count > 1)
            {
                foreach (NorleRio.Process dp in processes)
                {
                    if (dp.ProcessName.ToLower() == appName && count > 1)
                    {
                        dp.Kill();
                        count--;
                    }
                }
            }
        }

        #endregion
    }
}
