// Part of the host example: answers the add-in's modal dialogs, as a person at the screen would, from the model
// file's <dialog button=".." set="Control=value;.."/> entries in order (a list's items a|b are selected, and ticked),
// or with the dialog's first button; a dialog still open after its answer takes the next entry, or is closed when
// none is left.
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
        readonly HashSet<Form> seen = new HashSet<Form>(), clicking = new HashSet<Form>();
        readonly List<Form> order = new List<Form>();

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
            var form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.Modal);
            // A form is answered once its Load is done, as a person can click it only then (Load may call DoEvents).
            if (form == null || clicking.Contains(form) || !(bool)typeof(Form).GetProperty("IsLoaded", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form)) return;
            if (seen.Add(form)) order.Add(form);
            else if (answers.Count == 0) { say("dialog \"" + form.Text + "\" -> closed"); form.Close(); return; }
            var field = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            string text = field != null ? (string)field.GetValue(form) : "";
            var answer = answers.Count > 0 ? answers.Dequeue() : null;
            foreach (var pair in ((string)answer?.Attribute("set") ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var kv = pair.Split(new[] { '=' }, 2);
                // By control name, or, for a dialog whose controls have none (a file dialog), by the first of that type.
                var control = All(form).FirstOrDefault(c => c.Name == kv[0]) ?? All(form).FirstOrDefault(c => c.GetType().Name == kv[0]);
                if (control is CheckBox) ((CheckBox)control).Checked = kv[1] == "true";
                else if (control is RadioButton) ((RadioButton)control).Checked = kv[1] == "true";
                else if (control is ListBox)
                {
                    var list = (ListBox)control;
                    foreach (var item in kv[1].Split('|')) { int i = list.FindStringExact(item); if (i >= 0) list.SetSelected(i, true); if (i >= 0 && list is CheckedListBox) ((CheckedListBox)list).SetItemChecked(i, true); }
                }
                else if (control is TabControl) ((TabControl)control).SelectedTab = ((TabControl)control).TabPages.Cast<TabPage>().First(t => t.Text == kv[1] || t.Name == kv[1]);
                else if (control != null) control.Text = kv[1];
            }
            var buttons = All(form).OfType<Button>().Where(b => b.Visible).ToList();
            var wanted = (string)answer?.Attribute("button");
            // A button named in the entry may sit on a tab page not shown.
            var button = wanted == null ? buttons.FirstOrDefault() : buttons.FirstOrDefault(b => Plain(b.Text) == wanted) ?? All(form).OfType<Button>().FirstOrDefault(b => b.Name == wanted);
            say("dialog \"" + form.Text + "\"" + (text == "" ? "" : ": " + text.Replace("\n", " ").Replace("\r", "")) + " -> " + (button == null ? "closed" : Plain(button.Text)));
            if (button == null) { form.Close(); return; }
            // Clicked from the form's own message loop, so dialogs the click opens are answered too.
            clicking.Add(form);
            form.BeginInvoke((Action)(() => { button.PerformClick(); clicking.Remove(form); }));
        }

        // Dialogs closed but not disposed are disposed here, the last opened first: Mono's finalizer of a dialog whose
        // owner is gone fails and ends the process.
        public void Dispose() { timer?.Dispose(); for (int i = order.Count - 1; i >= 0; i--) if (!order[i].IsDisposed) order[i].Dispose(); }
    }
}
