// The host example: a stand-in for the Revit program itself. It loads a model file into the Revit stand-in,
// starts the ribbon as Revit does, runs one command as a ribbon button press does, shuts the ribbon down, writes
// the model back and prints what changed. Dialogs the add-in shows are answered from the model file's <dialog>
// entries (or with their first button), so a run needs no one at the screen; REVITHOST_INTERACTIVE=1 leaves them
// to the user.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Linq;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitHost
{
    public static class Host
    {
        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.WriteLine("usage: RevitHost.exe <model.xml> [<assembly.dll>] <Namespace.Class> [message]");
                return 2;
            }
            bool dll = args[1].EndsWith(".dll", StringComparison.OrdinalIgnoreCase);
            string cls = dll ? args[2] : args[1];
            int m = dll ? 3 : 2;
            Run(args[0], dll ? args[1] : null, cls, args.Length > m ? args[m] : "");
            return 0;
        }

        static List<string> output;
        static void Say(string line) { output.Add(line); Console.WriteLine(line); }

        /// <summary>Runs a command on a model file as Revit would; returns the lines printed.</summary>
        public static List<string> Run(string modelPath, string assemblyName, string className, string message = "")
        {
            output = new List<string>();
            string folder = Path.GetDirectoryName(typeof(Host).Assembly.Location);
            var original = XElement.Load(modelPath);
            var app = new Autodesk.Revit.ApplicationServices.Application();
            var doc = StandIn.ModelFile.Load(modelPath, app);
            var before = StandIn.ModelFile.Save(doc);
            var dialogs = new Dialogs(original.Elements("dialog"), Say);

            var uiControlled = new UIControlledApplication(new Autodesk.Revit.ApplicationServices.ControlledApplication());
            IExternalApplication ribbon = null;
            string ribbonPath = Path.Combine(folder, "2014Ribbon.dll");
            if (File.Exists(ribbonPath))
            {
                ribbon = (IExternalApplication)Assembly.LoadFrom(ribbonPath).CreateInstance("Revit.GARRILOR.GARRILORRibbon");
                Say("OnStartup: " + ribbon.OnStartup(uiControlled) + " (" + uiControlled.RibbonPanels.Count + " ribbon panels)");
            }

            if (assemblyName == null) assemblyName = FindAssembly(folder, className);
            var assembly = Assembly.LoadFrom(Path.IsPathRooted(assemblyName) ? assemblyName : Path.Combine(folder, assemblyName));
            var command = assembly.CreateInstance(className);
            if (command == null) throw new ArgumentException("No class " + className + " in " + assemblyName);
            var uiapp = new UIApplication(app);
            try
            {
                var external = command as IExternalCommand;
                if (external != null)
                {
                    var mode = command.GetType().GetCustomAttribute<TransactionAttribute>();
                    Transaction t = null;
                    // Only Automatic mode opens a transaction here, and a command without the
                    // attribute or in ReadOnly mode runs unchecked. Revit requires the Transaction
                    // attribute and keeps a ReadOnly command from changing the document.
                    if (mode != null && mode.Mode == TransactionMode.Automatic) { t = new Transaction(doc, className); t.Start(); }
                    // The element set is created empty and never read back. Revit highlights the
                    // elements a failed command puts in it.
                    var result = external.Execute(new ExternalCommandData(uiapp), ref message, new ElementSet());
                    if (t != null) { if (result == Result.Succeeded) t.Commit(); else t.RollBack(); }
                    Say("Result: " + result + (string.IsNullOrEmpty(message) ? "" : " (" + message + ")"));
                }
                else
                {
                    // A public class with Execute(UIApplication), as the add-in's callers hand it the application.
                    command.GetType().GetMethod("Execute", new[] { typeof(UIApplication) }).Invoke(command, new object[] { uiapp });
                    Say("Execute(UIApplication) returned");
                }
            }
            catch (Exception e)
            {
                var inner = e is TargetInvocationException && e.InnerException != null ? e.InnerException : e;
                Say("Result: Failed (the command threw " + inner.GetType().Name + ": " + inner.Message + ")");
            }
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
            {
                Say("window left open: \"" + f.Text + "\"");
                f.Close();
            }
            if (ribbon != null) Say("OnShutdown: " + ribbon.OnShutdown(uiControlled));
            dialogs.Dispose();

            if (doc.ShownElements.Count > 0) Say("view zoomed to: " + string.Join(" ", doc.ShownElements));
            var after = StandIn.ModelFile.Save(doc);
            after.Add(original.Elements("pick"), original.Elements("dialog"));
            after.Save(modelPath);
            var changes = StandIn.ModelFile.Changes(before, after);
            foreach (var line in changes) Say(line);
            if (changes.Count == 0) Say("model unchanged");
            return output;
        }

        static string FindAssembly(string folder, string className)
        {
            foreach (var name in new[] { "2014Bridge.dll", "2014Ribbon.dll", "2014AddIns.dll", "2014ParameterXfmr.dll" })
            {
                var path = Path.Combine(folder, name);
                if (File.Exists(path) && Assembly.LoadFrom(path).GetType(className) != null) return name;
            }
            throw new ArgumentException("No assembly in " + folder + " holds " + className);
        }
    }
}
