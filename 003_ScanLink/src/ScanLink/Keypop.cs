using System;
using System.Drawing;
using System.Windows.Forms;
using NorleRio;

namespace ScanLink
{
	/// <summary>
	/// The screens' pop-up keyboard: tapping a text box opens a small keyboard form with the box's
	/// caption and text. Its keys type, "&lt;" rubs out, Esc leaves the box as it was; OK puts the
	/// text into the box, or hands it to the box's callback where one is given.
	/// </summary>
	public class Keypop
	{
		public delegate void CallbackDelegate(string text);

		private static readonly string[][] keys = {
			new string[] { "1", "2", "3", "4", "5", "6", "7", "8", "9", "0" },
			new string[] { "Q", "W", "E", "R", "T", "Y", "U", "I", "O", "P" },
			new string[] { "A", "S", "D", "F", "G", "H", "J", "K", "L" },
			new string[] { "Z", "X", "C", "V", "B", "N", "M" } };

		public void Add(TextBox box, string caption)
		{
			Add(box, caption, false, false, null);
		}

		// No caller sets the two flags; the keyboard is the same either way.
		public void Add(TextBox box, string caption, bool numeric, bool password, CallbackDelegate callback)
		{
			box.Click += delegate { Pop(box, caption, callback); };
		}

		private static void Pop(TextBox box, string caption, CallbackDelegate callback)
		{
			Form form = new Form();
			form.Text = caption;
			form.ClientSize = new Size(SIPControl.XFactor(240), SIPControl.YFactor(136));
			TextBox text = new TextBox();
			text.Text = box.Text;
			text.Bounds = new Rectangle(0, 0, form.ClientSize.Width, SIPControl.YFactor(20));
			SIPControl sip = new SIPControl();
			sip.Bounds = new Rectangle(0, SIPControl.YFactor(26), form.ClientSize.Width, SIPControl.YFactor(110));
			for (int row = 0; row < keys.Length; row++)
				sip.Rows.Add(new ButtonRow(keys[row], row * 10, row * 21));
			ButtonRow commands = new ButtonRow(new string[] { "<", "Esc", "OK" }, 80, 84);
			commands.ButtonWidth = 50;
			sip.Rows.Add(commands);
			sip.ButtonClick += delegate(object sender, ButtonClickEventArgs e)
			{
				if (e.Button.Text == "OK")
					form.DialogResult = DialogResult.OK;
				else if (e.Button.Text == "Esc")
					form.DialogResult = DialogResult.Cancel;
				else if (e.Button.Text == "<")
					text.Text = text.Text.Substring(0, Math.Max(0, text.Text.Length - 1));
				else
					text.Text += e.Button.Text;
			};
			form.Controls.Add(text);
			form.Controls.Add(sip);

			if (form.ShowDialog() == DialogResult.OK)
			{
				if (callback != null)
					callback(text.Text);
				else
					box.Text = text.Text;
			}
			form.Dispose();
		}
	}
}
