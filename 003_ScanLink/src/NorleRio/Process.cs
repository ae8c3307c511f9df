using System;
using System.IO;

namespace NorleRio
{
	/// <summary>
	/// A running program as the device lists it, by its file name; a program that mono runs is
	/// listed by its .exe.
	/// </summary>
	public class Process
	{
		private System.Diagnostics.Process process;

		private Process(System.Diagnostics.Process process)
		{
			this.process = process;
		}

		public static Process[] GetProcesses()
		{
			System.Diagnostics.Process[] all = System.Diagnostics.Process.GetProcesses();
			Process[] processes = new Process[all.Length];
			for (int i = 0; i < all.Length; i++)
				processes[i] = new Process(all[i]);
			return processes;
		}

		public string ProcessName
		{
			get
			{
				try
				{
					foreach (string arg in File.ReadAllText("/proc/" + process.Id + "/cmdline").Split('\0'))
						if (arg.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
							return Path.GetFileName(arg);
				}
				catch (IOException) { }
				return process.ProcessName;
			}
		}

		public void Kill()
		{
			process.Kill();
		}
	}
}
