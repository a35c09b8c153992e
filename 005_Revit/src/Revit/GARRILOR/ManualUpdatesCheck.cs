/*
 * Writes an updater executable, held as a byte resource, to disk and launches it through the
 * shell, so the Revit command returns once the process starts. The file goes into an Updates
 * folder under the user's Documents. It goes to C:\Temp instead when that path is not on drive C
 * or when writing there fails. Elevation is requested only on Windows Vista or later, and only
 * when the add-in assembly sits under a ProgramData path.
 */
using System;
using System.Windows.Forms;
using System.IO;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    [RegenerationAttribute(RegenerationOption.Manual)]
    [TransactionAttribute(TransactionMode.Manual)]
    [JournalingAttribute(JournalingMode.UsingCommandData)]

    public class ManualUpdatesCheck : IExternalCommand
    {
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            string AppDataPath = null;
            AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            string RFToolsUpdateFolder = null;
            RFToolsUpdateFolder = AppDataPath + "\\RFTools Files\\Updates\\";
            Directory.CreateDirectory(RFToolsUpdateFolder);

            // Only prefixes the file name, giving 2014RFToolsWebUpdater.exe; the bytes written
            // always come from the _2014 resource.
            string ResourceToUse = "2014";

            try
            {
                string AppDataUpdaterResource = RFToolsUpdateFolder + ResourceToUse + "RFToolsWebUpdater.exe";
                if (AppDataUpdaterResource.Contains("C:"))
                {
                    try
                    {
                        File.WriteAllBytes(AppDataUpdaterResource, global::Ribbon.Properties.Resources._2014RFToolsWebUpdater);
                    }
                    catch (Exception)
                    {
                        Directory.CreateDirectory("C:\\Temp\\");
                        AppDataUpdaterResource = "C:\\Temp\\" + ResourceToUse + "RFToolsWebUpdater.exe";
                        File.WriteAllBytes(AppDataUpdaterResource, global::Ribbon.Properties.Resources._2014RFToolsWebUpdater);
                    }
                }
                else
                {
                    Directory.CreateDirectory("C:\\Temp\\");
                    AppDataUpdaterResource = "C:\\Temp\\" + ResourceToUse + "RFToolsWebUpdater.exe";
                    File.WriteAllBytes(AppDataUpdaterResource, global::Ribbon.Properties.Resources._2014RFToolsWebUpdater);
                }

                string PathToDLL = typeof(GARRILORRibbon).Assembly.Location;

                System.Diagnostics.ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo();
                // ToLower makes the ProgramData match case-insensitive; the runas verb takes
                // effect only because UseShellExecute is true.
                if (System.Environment.OSVersion.Version.Major >= 6 && PathToDLL.ToLower().Contains("programdata"))
                {
                    startInfo.Verb = "runas";
                }
                startInfo.UseShellExecute = true;
                startInfo.FileName = AppDataUpdaterResource;

                try
                {
                    System.Diagnostics.Process.Start(startInfo);
                }
                catch (Exception)
                {
                    // If the elevated start throws, as when the user declines the prompt, the verb
                    // is cleared and the updater starts with normal rights; a second failure
                    // reaches the outer catch.
                    startInfo.Verb = "";
                    System.Diagnostics.Process.Start(startInfo);
                }
            }
            catch (Exception f)
            {
                MessageBox.Show("Error loading updater: " + f.Message);
            }
            // Succeeded is returned even after an error, so Revit reports no failure of its own.
            return Result.Succeeded;
        }
    }

}
