using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NorleRio;

namespace ScanLink.Tests
{
    /// <summary>
    /// Plays the handheld's user while the screens run their modal loops: from a Forms timer, each
    /// step waits until its screen is the newest one open, then acts on it (a step that gives
    /// false is tried again). Message boxes are read into Boxes and answered with their first
    /// button. After a minute every screen is closed, so that a stuck script fails its test.
    /// </summary>
    class User : IDisposable
    {
        public readonly List<string> Boxes = new List<string>();
        private readonly List<KeyValuePair<string, Func<Form, bool>>> steps = new List<KeyValuePair<string, Func<Form, bool>>>();
        private readonly Timer timer = new Timer { Interval = 100 };
        private readonly Stopwatch clock = Stopwatch.StartNew();
        private bool pending;

        public User()
        {
            timer.Tick += Tick;
            timer.Start();
        }

        public User On(string screen, Func<Form, bool> step)
        {
            steps.Add(new KeyValuePair<string, Func<Form, bool>>(screen, step));
            return this;
        }

        public User On(string screen, Action<Form> step)
        {
            return On(screen, f => { step(f); return true; });
        }

        public User Box()
        {
            return On("MessageBoxForm", f =>
            {
                Boxes.Add(f.Text + ": " + Field<string>(f, "msgbox_text"));
                Field<Button[]>(f, "buttons").First(b => b != null).PerformClick();
            });
        }

        public bool Done { get { return steps.Count == 0; } }

        private void Tick(object sender, EventArgs e)
        {
            Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible);
            if (clock.Elapsed > TimeSpan.FromMinutes(1))
                foreach (Form open in Application.OpenForms.Cast<Form>().Reverse().ToList())
                    open.Close();
            if (pending || steps.Count == 0 || top == null || top.GetType().Name != steps[0].Key)
                return;
            KeyValuePair<string, Func<Form, bool>> step = steps[0];
            steps.RemoveAt(0);
            pending = true;
            top.BeginInvoke((MethodInvoker)delegate
            {
                pending = false;
                if (!step.Value(top))
                    steps.Insert(0, step);
            });
        }

        public void Dispose()
        {
            timer.Dispose();
        }

        public static T Field<T>(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
                if (f != null)
                    return (T)f.GetValue(o);
            }
            throw new MissingFieldException(name);
        }

        public static void Click(Form f, string button)
        {
            Field<Button>(f, button).PerformClick();
        }

        // A tap: the control's protected mouse and click handlers, as the touch screen raises them.
        public static void Tap(Control c, int x, int y)
        {
            Call(c, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
            Call(c, "OnClick", EventArgs.Empty);
            Call(c, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
        }

        private static void Call(Control c, string handler, EventArgs e)
        {
            typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { e });
        }

        // Taps the pop-up keyboard's keys.
        public static void Keys(Form keyboard, params string[] keys)
        {
            SIPControl sip = keyboard.Controls.OfType<SIPControl>().Single();
            foreach (string key in keys)
            {
                KeyButton button = sip.Rows.Cast<ButtonRow>().SelectMany(r => r.Buttons.Cast<KeyButton>()).First(b => b.Text == key);
                Tap(sip, button.Bounds.X + 1, button.Bounds.Y + 1);
            }
        }

        // Types text on the pop-up keyboard, then taps OK.
        public static void Type(Form keyboard, string text)
        {
            Keys(keyboard, text.Select(ch => ch.ToString()).Concat(new[] { "OK" }).ToArray());
        }
    }
}
