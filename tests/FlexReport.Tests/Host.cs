// Test support: the example's host window on its sample report, and the designer's input as
// Windows Forms delivers it (mouse and key events in client coordinates).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.FlexReport;
using FlexReportDesignerExample;

namespace FlexReport.Tests
{
    public sealed class Host : IDisposable
    {
        public readonly DesignerForm Form = new DesignerForm();
        public C1FlexReportDesigner D => Form.Designer;
        public C1FlexReport Report => D.Report;

        public Host()
        {
            Form.Show();
            Application.DoEvents();
        }

        public void Dispose()
        {
            Ctrl(false);
            Form.Dispose();
        }

        public FieldBase Field(string name) => Report.Fields[name];

        /// <summary>Selects the field and gives its rectangle in client coordinates.</summary>
        public Rectangle Rect(string name)
        {
            D.SelectField(Field(name), true, true);
            return D.PrimarySelectionToClient();
        }

        public static Point Center(Rectangle r) => new Point(r.X + r.Width / 2, r.Y + r.Height / 2);

        /// <summary>Names of the selected fields.</summary>
        public IEnumerable<string> Selected => D.Selection.SelectedBands.Where(t => t.IsField).Select(t => t.GetItem(D).Item.Field.Name);

        public void Mouse(string what, Point p, MouseButtons b = MouseButtons.Left)
            => Call("OnMouse" + what, new MouseEventArgs(b, 1, p.X, p.Y, 0));

        /// <summary>Hover, press, release and click at p.</summary>
        public void Click(Point p)
        {
            Mouse("Move", p, MouseButtons.None);
            Mouse("Down", p);
            Mouse("Up", p);
            Mouse("Click", p);
        }

        /// <summary>Hover at from, press, move in steps to to, release (and the click that follows a release).</summary>
        public void Drag(Point from, Point to)
        {
            Mouse("Move", from, MouseButtons.None);
            Mouse("Down", from);
            for (int i = 1; i <= 5; i++)
                Mouse("Move", new Point(from.X + (to.X - from.X) * i / 5, from.Y + (to.Y - from.Y) * i / 5));
            Mouse("Up", to);
            Mouse("Click", to);
        }

        public void Key(Keys k) => Call("OnKeyDown", new KeyEventArgs(k));
        public void Type(char c) => Call("OnKeyPress", new KeyPressEventArgs(c));
        public void Raise(string method) => Call(method, EventArgs.Empty);

        void Call(string method, EventArgs e)
            => typeof(Control).GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(D, new object[] { e });

        /// <summary>Holds the Ctrl key down (Mono's keyboard state, which Control.ModifierKeys reads).</summary>
        public static void Ctrl(bool down)
        {
            var kb = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
            var state = (byte[])kb.GetType().GetField("key_state_table", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(kb);
            state[(int)Keys.ControlKey] = (byte)(down ? 0x80 : 0);
        }

        /// <summary>Runs answer on the next window of type T that opens (a picker drops down, a dialog shows).</summary>
        public static void OnNext<T>(Action<T> answer) where T : Form
        {
            var open = Application.OpenForms.Cast<Form>().ToList();
            var t = new Timer { Interval = 50 };
            t.Tick += (s, e) =>
            {
                var f = Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible && !open.Contains(x));
                if (f == null) return;
                t.Dispose();
                try { answer(f); }
                // A window left open (no answer given, or the answer failed) is closed.
                finally { if (f.Visible && f.DialogResult == DialogResult.None) f.Close(); }
            };
            t.Start();
        }
    }
}
