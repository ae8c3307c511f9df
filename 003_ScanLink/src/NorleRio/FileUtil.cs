using System;
using System.IO;
using System.Threading;
using System.Collections;
using System.Text;
using System.Reflection;


namespace NorleRio
{
	/// <summary>
	/// Each record is laid out as a flag byte (' ' live, '*' deleted), then a two-byte
	/// little-endian length, then the data. Deleting a record only changes its flag, and the space
	/// is reclaimed by Truncate or Pack.
	/// </summary>
	internal class FileUtil :  FileStream
	{
		//A delimited record file where records can be flagged as deleted.
		//Deleted records may be removed by:
		//1. Truncate: set the length to zero if no non-deleted records are left in the file
		//2. Pack: rewrite the non-deleted records at the beginning of the file and cut off the rest

        public FileUtil(string FileName, FileMode fm) : base(FileName, fm, FileAccess.ReadWrite, FileShare.None) { }

		//This functions singletons the text file and returns an open FileStream object
		public static FileUtil NewFileUtil(string FileName)
		{
			FileName = ApplicationPath() + @"\" + FileName;

			FileUtil fifo = null;
			bool res;
			// Retries every 10 ms with no limit until the file opens with exclusive access. If
			// another holder never lets go, the caller blocks forever.
			do
			{
				res = true;
				try
				{
					if (File.Exists(FileName))
						fifo = new FileUtil(FileName, FileMode.Open);
					else
						fifo = new FileUtil(FileName, FileMode.Create);
				}
				catch
				{
					res = false; //File in use by some other program
					Thread.Sleep(10);
				}
			} while (!res);
			return fifo;
		}

		// Returns application path.
		public static string ApplicationPath()
		{
			// The path is cut after its last backslash. If there is no backslash, the result is
			// empty and the file name is used as given.
			string path = new Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath.Replace('/', '\\');
			// Started by its device path (as TundraUpdate starts it), Mono puts that path behind the
			// folder that it was started from, after a doubled backslash.
			path = path.Substring(path.LastIndexOf(@"\\") + 1);
			int index = path.LastIndexOf(@"\");
			if (index == -1)
				path = "";
			else
				path = path.Remove(index + 1, path.Length - index - 1);
			return path;
		}

		// Reads a delimited recordfrom the stream
		//		Structure: 1 byte del flag (' ' for not deleted, '*' for deleted),
		//			two bytes for length of message, length of message
		//		and the message itself
		//		Returns true if a complete record was read
		private bool ReadRec(out byte[] data, out bool delFlag, out int offset)
		{
			bool res = false;
			data = new byte[0];
			delFlag = true;
			offset=0;

			try
			{
				offset = (int)this.Seek(0, SeekOrigin.Current);
				int cnt,b;
				if ((b=this.ReadByte())!=-1)
				{
					// Any flag byte other than '*' counts as a live record.
					delFlag = (byte)b == '*';
					cnt = this.ReadByte();
					// The length is low byte first, so at most 65535. For example, 300 is stored
					// as 0x2C, 0x01.
					cnt |= (this.ReadByte() & 0xFF) << 8;
					data = new byte[cnt];
					// A short read means a truncated record and returns false, which ends every
					// scanning loop. Exceptions are swallowed and also return false.
					res = this.Read(data, 0, cnt) == cnt;
				}
			} 
			catch{}
			return res;
		}


		// Writes a delimited record at the current position
		private void WriteRec(byte[] data, bool delFlag)
		{
			if (delFlag)
				this.WriteByte((byte)'*');
			else
				this.WriteByte((byte)' ');
			// Only the low 16 bits of the length are stored, so data must stay within 65535 bytes
			// to read back whole.
			this.WriteByte((byte) (data.Length & 0xFF));
			this.WriteByte((byte) ((data.Length >> 8) & 0xFF));
			this.Write(data, 0, data.Length);
		}

		public void WriteData(byte[] data, bool delFlag, int offset)
		{
			// The offset is relative to the current position, not to the start of the file.
			this.Seek(offset, SeekOrigin.Current);
			WriteRec(data, delFlag);
		}

		public bool Truncate()
		{
			bool res = false;
			bool wasDel = true;

			this.Seek(0, SeekOrigin.Begin);
			int offset;
			byte[] data;
			bool delFlag;
			// Stops at the first live record. The file is emptied only when every record is
			// flagged deleted, and an empty file counts as all-deleted.
			while (this.ReadRec(out data, out delFlag, out offset))
			{
				if (!delFlag)
				{
					wasDel = false;
					break;
				}
			}

			if (wasDel)
			{
				this.SetLength(0);
				res = true;
			}
			return res;
		}

		public bool Pack()
		{
			int offset;
			byte[] data;
			bool delFlag;
			ArrayList dataList = new ArrayList();

			this.Seek(0, SeekOrigin.Begin);
			// All live records are held in memory before being rewritten in place from the start
			// of the file.
			while (this.ReadRec(out data, out delFlag, out offset))
			{
				if (!delFlag)
					dataList.Add(data);
			}

			//Write non-del rec to the beg
			this.Seek(0, SeekOrigin.Begin);
			for (int i = 0; i < dataList.Count; i++)
				WriteRec((byte[])dataList[i], false);
          
			// Cuts the file at the end of the last rewritten record, dropping leftover bytes.
			this.SetLength(this.Seek(0, SeekOrigin.Current));

			return dataList.Count == 0; //true if we just set the length due to no records
		}

		public byte[] GetData(int offset)
		{
			this.Seek(offset, SeekOrigin.Begin);
			bool delFlag;
			byte[] data;
			ReadRec(out data, out delFlag, out offset);
			return data;
		}

		//Delete
		public void Delete(int offset)
		{
			this.Seek(offset, SeekOrigin.Begin);
			// Overwrites only the flag byte. The offset must be the start of a record, as returned
			// by NextRecord or NextString.
			this.WriteByte((byte)'*');
		}

		//Attention:  Allocates new buffer for returned rec
		public bool NextRecord(out byte[] dataOut,out int offset)
		{
			bool res = false;
			dataOut=new byte[0];
			
			bool delFlag;
			byte[] data;
			// Reads on from the current position. The offset that comes back is the start of the
			// returned record and can be passed to Delete.
			while (this.ReadRec(out data, out delFlag, out offset))
			{
				if (!delFlag)
				{
					// The output keeps the two length bytes in front. For example, 3 data bytes
					// give 5 bytes: 03 00 followed by the data.
					dataOut = new byte[data.Length+2];
					dataOut[0] = (byte) (data.Length & 0xFF);
					dataOut[1] = (byte) ((data.Length >> 8) & 0xFF);
					Array.Copy(data,0,dataOut,2,data.Length);
					res = true;
					break;
				}
			}
			return res;
		}

		//Attention:  Allocates new string for returned string
		public bool NextString(out string record, out int offset)
		{
			bool res = false;
			record = "";
			bool delFlag;
			byte[] data;

			while (this.ReadRec(out data, out delFlag, out offset))
			{
				if (!delFlag)
				{
					// Bytes are decoded as ASCII, matching Add(string).
					record = Encoding.ASCII.GetString(data,0,data.Length);  //New allocation
					res = true;
					break;
				}
			}
			return res;
		}

		public void Add(byte[] data)
		{
			this.Seek(0, SeekOrigin.End);
			WriteRec(data, false);
		}

		public void Add(string s)
		{
			Add(Encoding.ASCII.GetBytes(s));	
		}
	}
}
