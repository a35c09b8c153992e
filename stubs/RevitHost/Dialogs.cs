// Part of the host example: answers the add-in's modal dialogs, as a person at the screen would, from the model
// file's <dialog button=".." set="Control=value;.."/> entries in order, or with the dialog's first button
// (a button the window lacks closes it).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;

namespace RevitHost
{
    class Dialogs : IDisposable
    {
        readonly Queue<XElement> answers;
        readonly Action<string> say;
        readonly Timer timer;
        readonly HashSet<Form> seen = new HashSet<Form>();

        public Dialogs(IEnumerable<XElement> scripted, Action<string> say)
        {
            answers = new Queue<XElement>(scripted);
            this.say = say;
            if (Environment.GetEnvironmentVariable("REVITHOST_INTERACTIVE") == "1") return;
            timer = new Timer { Interval = 300 };
            timer.Tick += (s, e) => AnswerTopDialog();
            timer.Start();
        }

        static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x))); }
        static string Plain(string s) { return (s ?? "").Replace("&", ""); }

        void AnswerTopDialog()
        {
            // A window that stays open after a button (a tool window) is answered again when the next entry says again="true".
            bool again = answers.Count > 0 && (string)answers.Peek().Attribute("again") == "true";
            var form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal && (again || !seen.Contains(f)));
            if (form == null) return;
            // Such an entry is kept for the tool window: a new dialog before it takes its first button.
            var answer = answers.Count > 0 && !(again && !seen.Contains(form)) ? answers.Dequeue() : null;
            seen.Add(form);
            var field = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            string text = field != null ? (string)field.GetValue(form) : "";
            foreach (var pair in ((string)answer?.Attribute("set") ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var kv = pair.Split(new[] { '=' }, 2);
                var control = All(form).FirstOrDefault(c => c.Name == kv[0]);
                if (control is CheckBox) ((CheckBox)control).Checked = kv[1] == "true";
                else if (control is RadioButton) ((RadioButton)control).Checked = kv[1] == "true";
                else if (control is ListBox)
                {
                    var list = (ListBox)control;
                    foreach (var item in kv[1].Split('|')) { int i = list.FindStringExact(item); if (i >= 0) list.SetSelected(i, true); }
                }
                else if (control != null) control.Text = kv[1];
            }
            var buttons = All(form).OfType<Button>().Where(b => b.Visible).ToList();
            var wanted = (string)answer?.Attribute("button");
            // A button named in the entry may sit on a tab page not shown.
            var button = wanted == null ? buttons.FirstOrDefault() : buttons.FirstOrDefault(b => Plain(b.Text) == wanted) ?? All(form).OfType<Button>().FirstOrDefault(b => b.Name == wanted);
            say("dialog \"" + form.Text + "\"" + (text == "" ? "" : ": " + text.Replace("\n", " ").Replace("\r", "")) + " -> " + (button == null ? "closed" : Plain(button.Text)));
            // Clicked after this tick returns, so dialogs the click opens are answered too.
            if (button != null) form.BeginInvoke((Action)button.PerformClick); else form.Close();
        }

        public void Dispose() { timer?.Dispose(); }
    }
}
