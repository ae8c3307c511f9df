// Stand-in for the handheld vendor's scanner library (Symbol.Barcode): its scanner takes its scans
// from the text file that the ScannerFile setting (appSettings) names, one line a scan, and
// delivers one while a read is armed, raising ReadNotify on the thread that made the reader.
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Symbol
{
    public enum Results
    {
        SUCCESS,
        CANCELED
    }
}

namespace Symbol.Barcode
{
    public class ReaderData
    {
        public ReaderData(Results result, string text)
        {
            Result = result;
            Text = text;
        }

        public Results Result { get; private set; }
        public string Text { get; private set; }
    }

    public class Reader : IDisposable
    {
        private readonly string file = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings["ScannerFile"].Value;
        private readonly Timer poll = new Timer { Interval = 200 };
        private bool armed;
        private ReaderData next;

        public event EventHandler ReadNotify;

        public Reader()
        {
            poll.Tick += Poll;
            poll.Enabled = true;
        }

        public void Read() { armed = true; }

        public void CancelRead() { armed = false; }

        public ReaderData GetNextReaderData() { return next; }

        public void Dispose() { poll.Dispose(); }

        private void Poll(object sender, EventArgs e)
        {
            string[] lines = armed && File.Exists(file) ? File.ReadAllLines(file) : new string[0];
            if (lines.Length == 0)
                return;
            File.WriteAllLines(file, lines.Skip(1));
            next = new ReaderData(Results.SUCCESS, lines[0]);
            armed = false;
            if (ReadNotify != null)
                ReadNotify(this, EventArgs.Empty);
        }
    }
}
