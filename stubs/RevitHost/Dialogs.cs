// Part of the host example: answers the add-in's modal dialogs, as a person at the screen would, from the model
// file's <dialog button=".." set="Control=value;.."/> entries in order, or with the dialog's first button.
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
        readonly HashSet<Form> seen = new HashSet<Form>(), busy = new HashSet<Form>();
        bool Named(Form f) { return answers.Count > 0 && (string)answers.Peek().Attribute("form") == f.Text; }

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
            // A form answered before is answered again (once its click has returned) by an entry naming it: form="its text".
            var form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal && (!seen.Contains(f) || (!busy.Contains(f) && Named(f))));
            if (form == null) return;
            seen.Add(form);
            var field = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            string text = field != null ? (string)field.GetValue(form) : "";
            // An entry naming a form waits for that form; other dialogs meanwhile get their first button.
            var answer = answers.Count > 0 && ((string)answers.Peek().Attribute("form") == null || Named(form)) ? answers.Dequeue() : null;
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
                else if (control is TabControl) ((TabControl)control).SelectedTab = ((TabControl)control).TabPages.Cast<TabPage>().First(t => t.Text == kv[1]);
                else if (control != null) control.Text = kv[1];
            }
            var buttons = All(form).OfType<Button>().Where(b => b.Visible).ToList();
            var wanted = (string)answer?.Attribute("button");
            var button = wanted == null ? buttons.FirstOrDefault() : buttons.FirstOrDefault(b => Plain(b.Text) == wanted || b.Name == wanted);
            say("dialog \"" + form.Text + "\"" + (text == "" ? "" : ": " + text.Replace("\n", " ").Replace("\r", "")) + " -> " + (button == null ? "closed" : Plain(button.Text)));
            // Clicked from the message loop, not inside this tick: Mono fires no tick while one runs, so dialogs the
            // click opens would wait for an answer that never comes.
            busy.Add(form);
            form.BeginInvoke((Action)(() => { try { if (button != null) button.PerformClick(); else form.Close(); } finally { busy.Remove(form); } }));
        }

        public void Dispose() { timer?.Dispose(); }
    }
}
