/*
 * Builds a Revit 2014 ribbon tab of tool buttons at startup and checks for newer add-in files at
 * shutdown. OnStartup hooks a dialog handler for users whose Windows domain name contains a fixed
 * marker text (the marker domain below). It then calls CreateGARRILORRibbon, which picks the
 * Bridge assembly that every command button points at (the copy beside this DLL or an updated copy
 * under the user's Documents folder) and lays out the panels. OnShutdown syncs files from a
 * network share by write time for the marker domain, and for everyone else compares local ini
 * versions with a downloaded ini and may launch an embedded updater. The Updates folder and its
 * Updates2014.ini are shared by both methods, so versions recorded at shutdown steer the Bridge
 * choice at the next startup.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using System.Windows.Media.Imaging;
using System.Windows.Interop;
using System.Reflection;
using System.IO;
using System.Net;
using System.Windows;
using System.Diagnostics;
using Autodesk.Revit.DB;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Revit creates this external application once, calls OnStartup while loading the add-in and
    /// OnShutdown when closing, so the ribbon is built once per session and the update check runs
    /// once at exit.
    /// </summary>
    [Transaction(TransactionMode.Automatic), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)]
    public class GARRILORRibbon : IExternalApplication
    {
        /// <summary>
        /// Every ini key ("2014Bridge", "2014Ribbon" and so on), every DLL and updater file name,
        /// and the Revit version check in CreateGARRILORRibbon are built from this text, which must
        /// equal Revit's VersionNumber exactly.
        /// </summary>
        const string VersionYear = "2014";
        /// <summary>
        /// Win32 imports: GetForegroundWindow and GetWindowText serve GetActiveWindowTitle, and
        /// DeleteObject frees the GDI bitmap handle LoadBitmap gets from each resource image.
        /// </summary>
        [DllImport("user32.dll")]
        static extern IntPtr GetForegroundWindow();
        [DllImport("user32.dll")]
        static extern int GetWindowText(IntPtr hWnd, StringBuilder text, int count);
        [DllImport("gdi32.dll")]
        static extern bool DeleteObject(IntPtr hObject);
        /// <summary>
        /// Declared but never read or written in the code shown here.
        /// </summary>
        private string LatestDocumentUsed;

        /// <summary>
        /// Returns the title of whichever window has focus, which need not be Revit's own window.
        /// </summary>
        private string GetActiveWindowTitle()
        {
            // Room for 255 title characters plus the terminator; longer titles come back cut.
            const int nChars = 256;
            IntPtr handle = IntPtr.Zero;
            StringBuilder Buff = new StringBuilder(nChars);
            handle = GetForegroundWindow();

            // GetWindowText returns the number of characters copied, so zero covers an untitled
            // window, no foreground window and a failed call, and all of these give null.
            if (GetWindowText(handle, Buff, nChars) > 0)
            {
                return Buff.ToString();
            }
            return null;
        }

        /// <summary>
        /// Registers the dialog handler for the marker domain only, then builds the ribbon. Any
        /// exception thrown while building is shown in a message box and reported to Revit as
        /// Failed. An early return inside CreateGARRILORRibbon for an unsupported Revit version
        /// still reports Succeeded.
        /// </summary>
        public Autodesk.Revit.UI.Result OnStartup(UIControlledApplication application)
        {
            try
            {
                if (System.Environment.UserDomainName.ToUpper().Contains("GARNETRA"))
                {
                    // Removed again in OnShutdown under the same domain test, so the handler stays
                    // attached for the whole session.
                    application.DialogBoxShowing += HandleDialogBoxShowingEvent;
                }

                CreateGARRILORRibbon(application);
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception e)
            {
                // The full exception text, stack trace included, goes to the user, because nothing
                // else records the failure.
                MessageBox.Show(e.ToString(), "Ribbon");
                return Autodesk.Revit.UI.Result.Failed;

            }
        }

        /// <summary>
        /// Runs one of two update paths, chosen by domain, then unhooks the dialog handler and
        /// returns Succeeded. The web path catches its own download and launch failures. The
        /// marker-domain path calls CheckRibbonUpdates without a try block, so its exceptions leave
        /// this method.
        /// </summary>
        public Autodesk.Revit.UI.Result OnShutdown(UIControlledApplication application)
        {
            if (System.Environment.UserDomainName.ToUpper().Contains("GARNETRA"))
            {

                // Network-share sync by file timestamps instead of version strings; no ini in the
                // Documents folder is read or written on this path.
                CheckRibbonUpdates();

            }
            else
            {
                #region Updates
                string LocalAppData = "";
                // SpecialFolder.Personal is the user's Documents folder, whatever the variable
                // name suggests; the Updates folder and both ini files live under it.
                LocalAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                string ParameterXfmrSetupNum = null;
                string SC_AddInsSetupNum = null;
                string Bridge2014Num = null;
                string FormGraph2014Num = null;
                string LocalRibbon2014Num = null;
                string webParameterXfmrSetupNum = null;
                string webSC_AddInsSetupNum = null;
                string webBridge2014Num = null;
                string webFormGraph2014Num = null;
                string webRibbon2014Num = null;
                string UVS = null;

                string pathAndFolderUpdates = null;
                pathAndFolderUpdates = LocalAppData + "\\RFTools Files\\Updates\\";
                // CreateDirectory succeeds whether or not the folder exists, so the ini write and
                // the download below always have a target folder.
                System.IO.Directory.CreateDirectory(pathAndFolderUpdates);


                string iniFilename = null;
                // Local record of installed component versions, e.g. Documents\RFTools
                // Files\Updates\Updates2014.ini.
                iniFilename = pathAndFolderUpdates + "Updates" + VersionYear + ".ini";

                // Reads the installed version of each component. UpdateVersionToSkip holds the
                // release fingerprint the user chose to ignore.
                if (System.IO.File.Exists(iniFilename))
                {

                    ParameterXfmrSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", iniFilename);
                    SC_AddInsSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", iniFilename);
                    Bridge2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", iniFilename);
                    FormGraph2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "FormGraph", iniFilename);
                    UVS = FileRoutines.GetValueFromUpdateIni("UpdateVersionToSkip", iniFilename);
                }
                else
                {
                    // When the ini is missing it is created first and read back; UVS stays null on
                    // this branch, so no release is skipped.
                    FileRoutines.CreateNewUpdateIni();
                    ParameterXfmrSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", iniFilename);
                    SC_AddInsSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", iniFilename);
                    Bridge2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", iniFilename);
                    FormGraph2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "FormGraph", iniFilename);


                }
                // The running ribbon's own version is fixed in code rather than read from the ini,
                // and it is the value compared with the published ribbon version further down.
                LocalRibbon2014Num = "1.0.2.01";
                try
                {
                    // Writes the ribbon version into the local ini on every shutdown so other
                    // readers of Updates2014.ini see it; a failed write is ignored and the check
                    // goes on.
                    FileRoutines.WriteorCreateValueAndIni(iniFilename, VersionYear + "Ribbon", LocalRibbon2014Num);
                }
                catch
                {
                }

                string pathAndFile = null;
                // The downloaded copy of the published versions, kept beside the local ini as
                // WebUpdates2014.ini.
                pathAndFile = pathAndFolderUpdates + "WebUpdates" + VersionYear + ".ini";

                // Downloads over the system default proxy with the logged-on user's credentials
                // and overwrites the previous copy. Any failure, such as no network, is swallowed,
                // so a copy left from an earlier run may still be read below.
                WebClient myWebClient;
                try
                {
                    myWebClient = new WebClient();
                    myWebClient.Proxy = WebRequest.DefaultWebProxy;
                    myWebClient.Proxy.Credentials = CredentialCache.DefaultCredentials;
                    myWebClient.DownloadFile("http://www.updates.example/projects/files/WebUpdates" + VersionYear + ".ini", pathAndFile);



                }
                catch (Exception ex)
                {
                }



                // Reads the five published versions, including one for the ribbon itself, which
                // the local side takes from LocalRibbon2014Num.
                if (System.IO.File.Exists(pathAndFile))
                {
                    webParameterXfmrSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", pathAndFile);
                    webSC_AddInsSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", pathAndFile);
                    webBridge2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", pathAndFile);
                    webFormGraph2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "FormGraph", pathAndFile);
                    webRibbon2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Ribbon", pathAndFile);

                }
                else
                {
                    webParameterXfmrSetupNum = "1.0.0";
                    webSC_AddInsSetupNum = "1.0.0";
                    webBridge2014Num = "1.0.0";
                    webFormGraph2014Num = "1.0.0";
                    webRibbon2014Num = "1.0.0";
                }


                // Collects the DLL names to reinstall, and netReinstallNeeded holds their count.
                // The array starts at length 1 and each hit resizes it to count+1, so the first
                // hit reuses slot 0 and no empty slot remains once anything is queued.
                string[] reinstallFilesNeeded = null;
                Array.Resize(ref reinstallFilesNeeded, 1);
                int netReinstallNeeded = 0;

                netReinstallNeeded = 0;
                bool oneUpdateisRibbon = false;

                // Fingerprint of the whole published release, the five web versions joined with no
                // separator. With the fallback values it is "1.0.01.0.01.0.01.0.01.0.0". A change
                // to any one published version gives a new fingerprint and ends a previous skip.
                string webUpdateVersion = webParameterXfmrSetupNum + webSC_AddInsSetupNum + webBridge2014Num + webFormGraph2014Num + webRibbon2014Num;
                // If the fingerprint equals the stored UpdateVersionToSkip, the user declined this
                // exact release and every comparison is bypassed, leaving the count at zero.
                if (UVS != webUpdateVersion)
                {

                    if (webParameterXfmrSetupNum.CompareTo(ParameterXfmrSetupNum) >0)
                    {
                        System.Array.Resize(ref reinstallFilesNeeded, netReinstallNeeded + 1);
                        reinstallFilesNeeded[netReinstallNeeded] = VersionYear + "ParameterXfmr.dll";
                        netReinstallNeeded = netReinstallNeeded + 1;
                    }
                    if (webSC_AddInsSetupNum.CompareTo(SC_AddInsSetupNum)>0)
                    {
                        System.Array.Resize(ref reinstallFilesNeeded, netReinstallNeeded + 1);
                        reinstallFilesNeeded[netReinstallNeeded] = VersionYear + "AddIns.dll";
                        netReinstallNeeded = netReinstallNeeded + 1;
                    }
                    if (webBridge2014Num.CompareTo(Bridge2014Num) > 0)
                    {
                        System.Array.Resize(ref reinstallFilesNeeded, netReinstallNeeded + 1);
                        reinstallFilesNeeded[netReinstallNeeded] = VersionYear + "Bridge.dll";
                        netReinstallNeeded = netReinstallNeeded + 1;
                    }
                    if (webFormGraph2014Num.CompareTo(FormGraph2014Num) >0)
                    {
                        System.Array.Resize(ref reinstallFilesNeeded, netReinstallNeeded + 1);
                        reinstallFilesNeeded[netReinstallNeeded] = VersionYear + "FormGraph.dll";
                        netReinstallNeeded = netReinstallNeeded + 1;
                    }
                    // The published ribbon version is checked against the hard-coded local value,
                    // and a hit here sets the flag that decides further down whether the user is
                    // asked before updating.
                    if (webRibbon2014Num.CompareTo(LocalRibbon2014Num) >0)
                    {
                        System.Array.Resize(ref reinstallFilesNeeded, netReinstallNeeded + 1);
                        reinstallFilesNeeded[netReinstallNeeded] = VersionYear + "Ribbon.dll";
                        netReinstallNeeded = netReinstallNeeded + 1;
                        oneUpdateisRibbon = true;
                    }

                }


                // The updater is extracted and started only when at least one component is newer.
                // The queued names are not passed to it; it receives at most the -quiet argument.
                if (netReinstallNeeded != 0)
                {
                    string pathAndAppName = null;


                    try
                    {
                        // The embedded updater executable is written beside the ini files only
                        // when that path contains "C:". If that write throws it falls back to
                        // C:\Temp, and paths on any other drive go straight to C:\Temp.
                        pathAndAppName = pathAndFolderUpdates + VersionYear + "RFToolsWebUpdater.exe";
                        if (pathAndAppName.Contains("C:"))
                        {
                            try
                            {
                                System.IO.File.WriteAllBytes(pathAndAppName, Ribbon.Properties.Resources._2014RFToolsWebUpdater);
                            }
                            catch (Exception ex)
                            {
                                // CreateDirectory leaves an existing C:\Temp as it is; the retried
                                // write is not caught here and falls to the outer catch.
                                System.IO.Directory.CreateDirectory("C:\\Temp\\");
                                pathAndAppName = "C:\\Temp\\" + VersionYear + "RFToolsWebUpdater.exe";
                                System.IO.File.WriteAllBytes(pathAndAppName, Ribbon.Properties.Resources._2014RFToolsWebUpdater);

                            }

                        }
                        else
                        {
                            System.IO.Directory.CreateDirectory("C:\\Temp\\");
                            pathAndAppName = "C:\\Temp\\" + VersionYear + "RFToolsWebUpdater.exe";
                            System.IO.File.WriteAllBytes(pathAndAppName, Ribbon.Properties.Resources._2014RFToolsWebUpdater);


                        }

                        // The user is asked only when all three hold: Windows major version 6 or
                        // later, the ribbon itself is newer, and this assembly was loaded from a
                        // path containing "programdata". In that case the updater starts with the
                        // runas verb, which requests elevation. In every other case it starts with
                        // -quiet and no prompt.
                        bool cancelUpdate = false;
                        var PSI = new ProcessStartInfo();
                        PSI.FileName = pathAndAppName;
                        if (Environment.OSVersion.Version.Major >= 6 && oneUpdateisRibbon != false && Assembly.GetExecutingAssembly().Location.ToLower().Contains("programdata"))
                        {
                            DialogResult result = MessageBox.Show("An updated version of Zenvarex Tools for Revit is available.  Would you like to update now?", "RF Tools Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                            // Answering No cancels the launch for this shutdown only, unless the
                            // second question stores a skip.
                            if (result == System.Windows.Forms.DialogResult.No)
                            {
                                cancelUpdate = true;
                                DialogResult result2 = MessageBox.Show("Would you like to turn off update reminders for this update version?\n\n (If you click 'Yes' you will not receive reminders until the next major update release.", "RF Tools Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);

                                // Yes stores the release fingerprint as UpdateVersionToSkip, so
                                // later shutdowns bypass the comparisons until the published
                                // versions change.
                                if (result2 == System.Windows.Forms.DialogResult.Yes)
                                {
                                    FileRoutines.WriteorCreateValueAndIni(iniFilename, "UpdateVersionToSkip", webUpdateVersion);

                                }
                            }
                            // Set even after a No, but the launch below is then skipped.
                            PSI.Verb = "runas";
                            
                        }
                        else
                        {
                            PSI.Arguments = " -quiet";
                        }
                        // The runas verb has effect only through the shell, so ShellExecute has to
                        // stay on.
                        PSI.UseShellExecute = true;

                        if (cancelUpdate == false)
                        {
                            try
                            {

                                // If starting with runas throws, the start is retried once with
                                // the verb cleared; a failure of that retry falls to the outer
                                // catch.
                                System.Diagnostics.Process.Start(PSI);
                            }
                            catch (Exception ex)
                            {
                                PSI.Verb = "";
                                System.Diagnostics.Process.Start(PSI);
                            }
                        }

                    }
                    catch (Exception ex)
                    {
                        // Every exception from extraction or launch ends here and the message test
                        // leads to no action, so shutdown always goes on and returns Succeeded.
                        if (ex.Message.Contains("being used"))
                        {
                            //dont worry, its just being used
                        }
                    }



                }

            #endregion
            }


            if (System.Environment.UserDomainName.ToUpper().Contains("GARNETRA"))
            {
                // Mirrors the subscription in OnStartup under the same domain test, so the handler
                // is removed only if it was added.
                application.DialogBoxShowing -= HandleDialogBoxShowingEvent;
            }
            return Autodesk.Revit.UI.Result.Succeeded;
        }
        /// <summary>
        /// Auto-confirms one Revit task dialog: the prompt whose message contains "This change will
        /// be applied to all elements of type" is answered with Ok, so it does not wait for the
        /// user. Other dialog kinds make the cast give null and pass through untouched. Any
        /// exception is ignored so the dialog event itself never fails.
        /// </summary>
        private void HandleDialogBoxShowingEvent(object sender, Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs args)
        {
            // Repeats the domain test that OnStartup already applied when subscribing.
            if (System.Environment.UserDomainName.ToUpper().Contains("GARNETRA"))
            {
                try
                {

                    Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs a = args as Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs;
                    if (a != null && a.Message.Contains("This change will be applied to all elements of type"))
                    {
                        a.OverrideResult((int)(TaskDialogResult.Ok));
                    }
                }
                catch
                {
                }

            }

        }

        /// <summary>
        /// Builds the whole tab. Each command button is a PushButtonData naming an assembly path
        /// and a full class name, and Revit loads that class from that assembly when the button is
        /// pressed. All tools except Get Updates therefore run from whichever Bridge DLL
        /// localUpdateBridge2014 finally names.
        /// </summary>
        private void CreateGARRILORRibbon(UIControlledApplication application)
        {
            // The help path comes from swapping this DLL's file name for a help page in a Help
            // subfolder beside it, e.g. ...\2014Ribbon.dll becomes ...\Help/LorvoVex2014Help.htm.
            // If the loaded file has another name, Replace finds nothing and the path stays the
            // DLL's own.
            string contextualFilename = Assembly.GetExecutingAssembly().Location.Replace(VersionYear + "Ribbon.dll", "Help/LorvoVex2014Help.htm");
            // One help object is shared by every button that gets contextual help.
            ContextualHelp ContextualHelpObject = new Autodesk.Revit.UI.ContextualHelp(ContextualHelpType.ChmFile, contextualFilename);

            // Revit's VersionNumber must be exactly "2014"; any other version gets a message, no
            // tab is created, and OnStartup still returns Succeeded.
            if (application.ControlledApplication.VersionNumber != VersionYear)
            {
                MessageBox.Show("This version of Revit appears to be unsupported by this application.  Please contact the supplier if you feel you have received this in error.", "RFTools Version Exception");

                return;
            }

            // Three audiences. The marker domain gets the extra reference, family, keynote,
            // circuit-tag, Power Suite and training tools. One named domain gets neither those
            // extras nor help and settings. Everyone else gets contextual help on the buttons and
            // the Settings panel.
            bool showReferenceDB = false;
            bool useHelpCategory = false;
            if (System.Environment.UserDomainName.ToUpper().Contains("GARNETRA") == true)
            {
                showReferenceDB = true;
                useHelpCategory = false;
            }
            else if (System.Environment.UserDomainName.ToUpper() == "RGV-NT")
            {
                showReferenceDB = false;
                useHelpCategory = false;
            }
            else
            {
                showReferenceDB = false;
                useHelpCategory = true;
            }
            // Default command assembly: the Bridge DLL beside this ribbon DLL, found by the same
            // file-name swap on this assembly's path.
            string localUpdateBridge2014 = Assembly.GetExecutingAssembly().Location.Replace(VersionYear + "Ribbon.dll", VersionYear + "Bridge.dll");
            string RFToolsName = null;
            string LocalAppData = null;
            string FileLocalUpdateBridge;

            string pathAndFolderUpdates = null;
            string LocalBridge2014Num = null;
            string LocalSC_AddInsSetupNum = null;
            string Local2014ParameterXfmrNum = null;
            string Local2014FormGraph2014Num = null;
            bool updateOverride;
            bool updateOveride2;

            // Marker-domain users always keep the sibling Bridge and see the tab under the marker
            // name; only others can be redirected to an updated Bridge.
            if (showReferenceDB)
            {
                RFToolsName = "GARNETRA";

            }
            else
            {
                RFToolsName = "RF Tools";
                LocalAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);

                // Updated libraries are looked for first under Documents\RFTools
                // Files\Updates\2014UpdatedLibraries and, if absent there, in a fixed folder on
                // C:.
                FileLocalUpdateBridge = LocalAppData + "\\RFTools Files\\Updates\\" + VersionYear + "UpdatedLibraries" + "\\" + VersionYear + "Bridge.dll";

                pathAndFolderUpdates = null;
                pathAndFolderUpdates = LocalAppData + "\\RFTools Files\\Updates\\";
                System.IO.Directory.CreateDirectory(pathAndFolderUpdates);



                string UpdateiniFilename = null;
                UpdateiniFilename = pathAndFolderUpdates + "Updates" + VersionYear + ".ini";

                if (System.IO.File.Exists(FileLocalUpdateBridge))
                {

                    // CompareTo below is called on these values, so a null from the ini throws a
                    // NullReferenceException; OnStartup then catches it and no ribbon is built.
                    Local2014ParameterXfmrNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", UpdateiniFilename);
                    LocalSC_AddInsSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", UpdateiniFilename);
                    LocalBridge2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", UpdateiniFilename);
                    Local2014FormGraph2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "FormGraph", UpdateiniFilename);
                    updateOveride2 = false;
                    if (Local2014ParameterXfmrNum.CompareTo("1.0.2.15") > 0)
                    {
                        updateOveride2 = true;
                    }
                    if (LocalSC_AddInsSetupNum.CompareTo("1.0.2.14") > 0)
                    {
                        updateOveride2 = true;
                    }
                    if (LocalBridge2014Num.CompareTo("1.0.2.06") > 0)
                    {
                        updateOveride2 = true;
                    }
                    if (Local2014FormGraph2014Num.CompareTo("1.0.2.0") > 0)
                    {
                        updateOveride2 = true;
                    }
                    // Any single component past its baseline is enough; all four buttons of the
                    // tab then switch to the updated Bridge together.
                    if (updateOveride2)
                    {


                        localUpdateBridge2014 = FileLocalUpdateBridge;
                    }



                }
                else if (System.IO.File.Exists("C:\\RFTools\\2014UpdatedLibraries\\2014Bridge.dll"))
                {

                    // Same baseline test for the fixed C: location. Both branches read versions
                    // from the same Documents ini, so the ini decides and the DLL file only has to
                    // exist.
                    FileLocalUpdateBridge = "C:\\RFTools\\2014UpdatedLibraries\\2014Bridge.dll";
                    Local2014ParameterXfmrNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "ParameterXfmr", UpdateiniFilename);
                    LocalSC_AddInsSetupNum = FileRoutines.GetValueFromUpdateIni(VersionYear + "AddIns", UpdateiniFilename);
                    LocalBridge2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "Bridge", UpdateiniFilename);
                    Local2014FormGraph2014Num = FileRoutines.GetValueFromUpdateIni(VersionYear + "FormGraph", UpdateiniFilename);
                    updateOverride = false;
                    if (Local2014ParameterXfmrNum.CompareTo("1.0.2.15") > 0)
                    {
                        updateOverride = true;
                    }
                    if (LocalSC_AddInsSetupNum.CompareTo("1.0.2.14") > 0)
                    {
                        updateOverride = true;
                    }
                    if (LocalBridge2014Num.CompareTo("1.0.2.06") > 0)
                    {
                        updateOverride = true;
                    }
                    if (Local2014FormGraph2014Num.CompareTo("1.0.2.0") > 0)
                    {
                        updateOverride = true;
                    }
                    if (updateOverride)
                    {

                        localUpdateBridge2014 = FileLocalUpdateBridge;
                    }
                }

            }

            // The tab is created before its panels, and panels appear in creation order: Shared
            // Tools, MEP Tools, then Training and Settings when enabled.
            application.CreateRibbonTab(RFToolsName);
            string ShareToolsSummary = "Shared Tools";
            RibbonPanel ribbonPanel1 = application.CreateRibbonPanel(RFToolsName, ShareToolsSummary);
            if (showReferenceDB)
            {

                // AddItem returns a RibbonItem, and the cast to PushButton lets tooltip and image
                // be set after adding; this button gets only a large image and no help.
                ButtonData data_referenceDB = new PushButtonData("ReferenceDB", "Reference DB", localUpdateBridge2014, "Revit.GARRILOR.UpdateReferenceDB");
                PushButton referenceDB_Button = ribbonPanel1.AddItem(data_referenceDB) as PushButton;
                referenceDB_Button.ToolTip = "Standards and Quick Reference Database";
                referenceDB_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.book32);
                ribbonPanel1.AddSeparator();
            }
            // Configured through the returned button after AddItem, whereas later buttons are
            // configured on the data object first; the result is the same either way.
            ButtonData data_ParameterXfmr = new PushButtonData("ParameterTransformer", "Parameter\nTransformer", localUpdateBridge2014, "Revit.GARRILOR.Updateparametermodifier");
            PushButton ParameterXfmr_Button = ribbonPanel1.AddItem(data_ParameterXfmr) as PushButton;
            ParameterXfmr_Button.ToolTip = "Export and import data to/from Excel. Advanced filtering of elements based on parameter or property values.  Modify parameter data of multiple families and categories simultaneously.";
            ParameterXfmr_Button.Image = LoadBitmap(Ribbon.Properties.Resources.ParameterTransformer16);

            ParameterXfmr_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.ParameterTransformer32);
            if (useHelpCategory)
            {
                ParameterXfmr_Button.SetContextualHelp(ContextualHelpObject);
            }
            ribbonPanel1.AddSeparator();

            // A pulldown runs no command itself. Its child buttons can only be added through the
            // PulldownButton returned after it is placed on the panel.
            PulldownButtonData data_ComplexMove = new PulldownButtonData("3DViews", "3D Sections");
            data_ComplexMove.ToolTip = "Create custom 3D section boxes for coordination";
            data_ComplexMove.Image = LoadBitmap(Ribbon.Properties.Resources.SectionBox16);
            data_ComplexMove.LargeImage = LoadBitmap(Ribbon.Properties.Resources.SectionBox32);
            if (useHelpCategory)
            {
                data_ComplexMove.SetContextualHelp(ContextualHelpObject);
            }

            PulldownButton Draw3D_button = ribbonPanel1.AddItem(data_ComplexMove) as PulldownButton;
            // Each child of the 3D Sections pulldown points at its own command class in the chosen
            // Bridge DLL.
            PushButton Draw3DBox_Button = Draw3D_button.AddPushButton(new PushButtonData("3DBox", "Draw Box", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreate3DViewsDrawBox"));
            Draw3DBox_Button.ToolTip = "Draw a rectangle to create a 3D Section Box of your selection";
            Draw3DBox_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.SectionBox32);
            Draw3DBox_Button.Image = LoadBitmap(Ribbon.Properties.Resources.SectionBox16);
            if (useHelpCategory)
            {
                Draw3DBox_Button.SetContextualHelp(ContextualHelpObject);
            }

            PushButton Draw3DSelection_Button = Draw3D_button.AddPushButton(new PushButtonData("SelectedItems", "Selected Items", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreate3DViewsSelectedItems"));
            Draw3DSelection_Button.ToolTip = "Create a 3D Section Box around your selected items";
            Draw3DSelection_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.SectionBox32);
            Draw3DSelection_Button.Image = LoadBitmap(Ribbon.Properties.Resources.SectionBox16);
            if (useHelpCategory)
            {
                Draw3DSelection_Button.SetContextualHelp(ContextualHelpObject);
            }

            PushButton Draw3DLevel_Button = Draw3D_button.AddPushButton(new PushButtonData("3DLevelOnly", "Current Level", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreate3DViewsLevelOnly"));
            Draw3DLevel_Button.ToolTip = "Create a new 3D View for the current level";
            Draw3DLevel_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.FloorPlan3D32);
            Draw3DLevel_Button.Image = LoadBitmap(Ribbon.Properties.Resources.FloorPlan3D16);
            if (useHelpCategory)
            {
                Draw3DLevel_Button.SetContextualHelp(ContextualHelpObject);
            }

            PushButton Draw3DCeiling_Button = Draw3D_button.AddPushButton(new PushButtonData("3DCeiling", "Current Level Ceiling", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreate3DViewsCeiling"));
            Draw3DCeiling_Button.ToolTip = "Create a new 3D View for the ceiling space of the current level (Use tool in 3D view or other non-plan view to create for all levels)";
            Draw3DCeiling_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.CeilingSlice32);
            Draw3DCeiling_Button.Image = LoadBitmap(Ribbon.Properties.Resources.CeilingSlice16);
            if (useHelpCategory)
            {
                Draw3DCeiling_Button.SetContextualHelp(ContextualHelpObject);
            }

            PushButton Draw3DLevels_Button = Draw3D_button.AddPushButton(new PushButtonData("3DLevels", "All Levels", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreate3DViews"));
            Draw3DLevels_Button.ToolTip = "Create a new 3D View for each level in the project";
            Draw3DLevels_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.LevelSlice32);
            Draw3DLevels_Button.Image = LoadBitmap(Ribbon.Properties.Resources.LevelSlice16);
            if (useHelpCategory)
            {
                Draw3DLevels_Button.SetContextualHelp(ContextualHelpObject);
            }

            ribbonPanel1.AddSeparator();
            // Configured fully on the data object before AddItem, so the returned item is not
            // kept.
            PushButtonData data_PSchedular = new PushButtonData("ParamScheduler", "Parameter\nScheduler", localUpdateBridge2014, "Revit.GARRILOR.UpdateFamilyParamScheduler");
            data_PSchedular.Image = LoadBitmap(Ribbon.Properties.Resources.ParameterScheduler16);
            data_PSchedular.LargeImage = LoadBitmap(Ribbon.Properties.Resources.ParameterScheduler32);
            data_PSchedular.ToolTip = "Import, export, and transfer Shared Parameters between projects, families, and Shared Parameter Files.";
            if (useHelpCategory)
            {
                data_PSchedular.SetContextualHelp(ContextualHelpObject);
            }
            ribbonPanel1.AddItem(data_PSchedular);
            ribbonPanel1.AddSeparator();


            PushButtonData data_projectSetup = new PushButtonData("ProjectSetup", "Project\nSetup", localUpdateBridge2014, "Revit.GARRILOR.UpdateCreateViewsAndSheets");
            data_projectSetup.ToolTip = "Automate project setup including sheets and views from templates or Excel list.";
            data_projectSetup.Image = LoadBitmap(Ribbon.Properties.Resources.ProjectSetup16);
            data_projectSetup.LargeImage = LoadBitmap(Ribbon.Properties.Resources.ProjectSetup32);
            if (useHelpCategory)
            {
                data_projectSetup.SetContextualHelp(ContextualHelpObject);
            }
            ribbonPanel1.AddItem(data_projectSetup);
            ribbonPanel1.AddSeparator();

            PushButtonData data_PLinker = new PushButtonData("ParameterLinker", "Parameter\nLinker", localUpdateBridge2014, "Revit.GARRILOR.UpdatePLinker");
            data_PLinker.ToolTip = "Link parameter values and synchronize between elements including reading from those in linked models.  Link diagrams to floor plans, rooms to spaces, and more.";
            data_PLinker.Image = LoadBitmap(Ribbon.Properties.Resources.Parameter_Linker16);
            data_PLinker.LargeImage = LoadBitmap(Ribbon.Properties.Resources.Parameter_Linker32);
            if (useHelpCategory)
            {
                data_PLinker.SetContextualHelp(ContextualHelpObject);
            }
            ribbonPanel1.AddItem(data_PLinker);
            ribbonPanel1.AddSeparator();

            if (showReferenceDB)
            {
                // Families button for the marker domain only; it has a large image and no small
                // image or help.
                ButtonData data_FamilyLoad = new PushButtonData("Families", "Families", localUpdateBridge2014, "Revit.GARRILOR.UpdateFamilyLoadForm");
                PushButton familyLoad_Button = ribbonPanel1.AddItem(data_FamilyLoad) as PushButton;
                familyLoad_Button.ToolTip = "Open network folder location of standard families.";
                familyLoad_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.FamilyLogo32);
                ribbonPanel1.AddSeparator();
            }
            //Draft XL
            PushButtonData data_DraftXL = new PushButtonData("DraftXL", "DraftXL", localUpdateBridge2014, "Revit.GARRILOR.UpdateDXL");
            data_DraftXL.ToolTip = "Convert Excel File to Revit Drafting View or CAD File";
            data_DraftXL.Image = LoadBitmap(Ribbon.Properties.Resources.DraftXL16);
            data_DraftXL.LargeImage = LoadBitmap(Ribbon.Properties.Resources.DraftXL32);
            if (useHelpCategory)
            {
                data_DraftXL.SetContextualHelp(ContextualHelpObject);
            }
            ribbonPanel1.AddItem(data_DraftXL);
            ribbonPanel1.AddSeparator();

            // Marker users get three small items stacked in one column; others get a single
            // full-size Project Folder button. Both branches use the same OpenProjectFolder name
            // and class, and only one of them ever runs.
            if (showReferenceDB)
            {
                PushButtonData data_EditKeynotes = new PushButtonData("EditKeynotes", "Edit Keynotes", localUpdateBridge2014, "Revit.GARRILOR.UpdateEditKeynotes");
                data_EditKeynotes.ToolTip = "Edit Keynote DB";
                data_EditKeynotes.Image = LoadBitmap(Ribbon.Properties.Resources.RFLogo16);
                PushButtonData data_RefreshKN = new PushButtonData("RefreshKeynoteDB", "Refresh KN DB", localUpdateBridge2014, "Revit.GARRILOR.UpdateRefreshKeynoteDB");
                data_RefreshKN.ToolTip = "Refresh Keynote DB (Requires 'Keynoting Settings' shortcut key to be set to 'KN')";
                data_RefreshKN.Image = LoadBitmap(Ribbon.Properties.Resources.RFLogo16);
                PushButtonData data_ProjectFolder = new PushButtonData("OpenProjectFolder", "Project Folder", localUpdateBridge2014, "Revit.GARRILOR.UpdateOpenProjectFolder");
                data_ProjectFolder.ToolTip = "Open Project Folder";
                data_ProjectFolder.Image = LoadBitmap(Ribbon.Properties.Resources.folder16);
                data_ProjectFolder.LargeImage = LoadBitmap(Ribbon.Properties.Resources.folder32);
                ribbonPanel1.AddStackedItems(data_EditKeynotes, data_RefreshKN, data_ProjectFolder);
                ribbonPanel1.AddSeparator();
            }
            else
            {
                // The line break in the label sets the full-size button's text on two lines.
                PushButtonData data_ProjectFolder = new PushButtonData("OpenProjectFolder", "Project\nFolder", localUpdateBridge2014, "Revit.GARRILOR.UpdateOpenProjectFolder");
                data_ProjectFolder.ToolTip = "Open Project Folder";
                data_ProjectFolder.Image = LoadBitmap(Ribbon.Properties.Resources.folder16);
                data_ProjectFolder.LargeImage = LoadBitmap(Ribbon.Properties.Resources.folder32);
                if (useHelpCategory)
                {
                    data_ProjectFolder.SetContextualHelp(ContextualHelpObject);
                }

                ribbonPanel1.AddItem(data_ProjectFolder);
                ribbonPanel1.AddSeparator();
            }


            // The Ray Cast pulldown in a stack gets only a small image; its child buttons are
            // added once the stack exists.
            PulldownButtonData data_RayCastTools = new PulldownButtonData("RayCastTools", "Ray Cast Tools");
            data_RayCastTools.ToolTip = "Cast vector rays to find closest geometry for moving or hosting.";
            data_RayCastTools.Image = LoadBitmap(Ribbon.Properties.Resources.RaytraceCreator16);
            if (useHelpCategory)
            {

                data_RayCastTools.SetContextualHelp(ContextualHelpObject);
            }
            PushButtonData data_ShowSelection = new PushButtonData("ZoomSelection", "Zoom Selection", localUpdateBridge2014, "Revit.GARRILOR.UpdateShowSelection");
            data_ShowSelection.ToolTip = "Zoom to fit around current selected elements";
            data_ShowSelection.Image = LoadBitmap(Ribbon.Properties.Resources.magnify16);
            data_ShowSelection.LargeImage = LoadBitmap(Ribbon.Properties.Resources.magnify32);
            if (useHelpCategory)
            {
                data_ShowSelection.SetContextualHelp(ContextualHelpObject);
            }
            PushButtonData data_OpenCADLink = new PushButtonData("OpenCADLink", "Open CAD Link", localUpdateBridge2014, "Revit.GARRILOR.UpdateOpenSelectedLink");
            data_OpenCADLink.ToolTip = "Open selected linked CAD file for editing.";
            data_OpenCADLink.LargeImage = LoadBitmap(Ribbon.Properties.Resources.LinkCAD32);
            data_OpenCADLink.Image = LoadBitmap(Ribbon.Properties.Resources.LinkCAD16);
            if (useHelpCategory)
            {

                data_OpenCADLink.SetContextualHelp(ContextualHelpObject);
            }

            // AddStackedItems returns the created items in argument order, so index 0 is the Ray
            // Cast pulldown.
            IList<RibbonItem> StackedItemsList = ribbonPanel1.AddStackedItems(data_RayCastTools, data_ShowSelection, data_OpenCADLink);

            PulldownButton RayCast_button = StackedItemsList[0] as PulldownButton;

            // The first three children move a selected element toward geometry found in a
            // direction; the last two create or copy elements. All run from the chosen Bridge.
            PushButton Raytrace1a_Button = RayCast_button.AddPushButton(new PushButtonData("RayCastMoveDown", "Ray Cast Move - Down", localUpdateBridge2014, "Revit.GARRILOR.UpdateRaytraceMoveDown"));
            Raytrace1a_Button.ToolTip = "Move element down to nearest surface (e.g. Roof or Site Topography).  Note: Some constraints or family editor templates used may prevent elements from moving.";
            Raytrace1a_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveDown32red);
            Raytrace1a_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveDown16red);
            if (useHelpCategory)
            {
                Raytrace1a_Button.SetContextualHelp(ContextualHelpObject);
            }


            PushButton Raytrace1b_Button = RayCast_button.AddPushButton(new PushButtonData("RayCasteMoveUp", "Ray Cast Move - Up", localUpdateBridge2014, "Revit.GARRILOR.UpdateRaytraceMoveUp"));
            Raytrace1b_Button.ToolTip = "Move element up to nearest surface (e.g. Ceiling or Floor).  Note: Some constraints or family editor templates used may prevent elements from moving.";
            Raytrace1b_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveUp32red);
            Raytrace1b_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveUp16red);
            if (useHelpCategory)
            {
                Raytrace1b_Button.SetContextualHelp(ContextualHelpObject);
            }


            PushButton Raytrace1c_Button = RayCast_button.AddPushButton(new PushButtonData("RayCastMoveToClosestWall", "Ray Cast Move - Closest Wall", localUpdateBridge2014, "Revit.GARRILOR.UpdateRaytraceMoveToClosestWall"));
            Raytrace1c_Button.ToolTip = "Move element to nearest wall.";
            Raytrace1c_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveLeftRight32);
            Raytrace1c_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RaytraceMoveLeftRight16);
            if (useHelpCategory)
            {
                Raytrace1c_Button.SetContextualHelp(ContextualHelpObject);
            }


            PushButton Raytrace1d_Button = RayCast_button.AddPushButton(new PushButtonData("RayCastElementCreator", "Ray Cast Element Creator", localUpdateBridge2014, "Revit.GARRILOR.UpdateRaytraceElementCreatorSub"));
            Raytrace1d_Button.ToolTip = "Create elements in each selected space or all spaces.";
            Raytrace1d_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RaytraceCreator32);
            Raytrace1d_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RaytraceCreator16);
            if (useHelpCategory) 
            {
                Raytrace1d_Button.SetContextualHelp(ContextualHelpObject);
            }

            PushButton Raytrace2_Button = RayCast_button.AddPushButton(new PushButtonData("RayCastElementCopy", "Ray Cast Element Copy: Windows", localUpdateBridge2014, "Revit.GARRILOR.UpdateRaytraceCopyWindows"));
            Raytrace2_Button.ToolTip = "Energy Modeling Tool: Copy windows from linked model to walls in current model.";
            Raytrace2_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.CopyWindows32);
            Raytrace2_Button.Image = LoadBitmap(Ribbon.Properties.Resources.CopyWindows16);
            if (useHelpCategory)
            {

                Raytrace2_Button.SetContextualHelp(ContextualHelpObject);
            }

            #region MEP
            //MEP
            string MEPToolsPanel = "MEP Tools";
            // Second panel on the same tab, holding circuiting, space and zone, and tagging tools.
            RibbonPanel ribbonMEPPanel = application.CreateRibbonPanel(RFToolsName, MEPToolsPanel);

            // Circuiting pulldown, stacked first so that index 0 of the returned list is this
            // pulldown.
            PulldownButtonData data_PullDownMEPSet = new PulldownButtonData("Circuiting", "Circuiting");
            data_PullDownMEPSet.ToolTip = "Circuiting Tools";
            data_PullDownMEPSet.Image = LoadBitmap(Ribbon.Properties.Resources.CktMove16);
            if (useHelpCategory)
            {

                data_PullDownMEPSet.SetContextualHelp(ContextualHelpObject);
            }
            PushButtonData data_FreeMove = new PushButtonData("FreeMove", "Free Move", localUpdateBridge2014, "Revit.GARRILOR.UpdateFreeMove");
            data_FreeMove.ToolTip = "Move elements freely without losing circuit information.  NOTE: Certain constraints set within the family editor may prevent some types of elements from being moved away from their host.";
            data_FreeMove.Image = LoadBitmap(Ribbon.Properties.Resources.move16);
            if (useHelpCategory)
            {

                data_FreeMove.SetContextualHelp(ContextualHelpObject);
            }
            PushButtonData data_SpaceAndZoneTools = new PushButtonData("SpaceAndZoneTools", "Space And Zone Tools", localUpdateBridge2014, "Revit.GARRILOR.UpdateSpaceAndZoneTools");
            // Only the icon depends on the audience; the command class is the same for both.
            if (showReferenceDB)
            {
                data_SpaceAndZoneTools.Image = LoadBitmap(Ribbon.Properties.Resources.glogo16);
            }
            else
            {
                data_SpaceAndZoneTools.Image = LoadBitmap(Ribbon.Properties.Resources.RFLogo16);
            }
            data_SpaceAndZoneTools.ToolTip = "Tools for creating and naming spaces and zones.";
            if (useHelpCategory)
            {

                data_SpaceAndZoneTools.SetContextualHelp(ContextualHelpObject);
            }


            IList<RibbonItem> StackedItemsMEP_List = ribbonMEPPanel.AddStackedItems(data_PullDownMEPSet, data_FreeMove, data_SpaceAndZoneTools);
            // Index 0 matches data_PullDownMEPSet, the first argument passed to AddStackedItems.
            PulldownButton CircuitingTools_button = StackedItemsMEP_List[0] as PulldownButton;

            PushButton RemoveFromCkt_Button = CircuitingTools_button.AddPushButton(new PushButtonData("RemoveFromCkt", "Remove From Circuit", localUpdateBridge2014, "Revit.GARRILOR.UpdateRemoveFromCkt"));
            RemoveFromCkt_Button.ToolTip = "Remove selected elements from circuits";
            RemoveFromCkt_Button.Image = LoadBitmap(Ribbon.Properties.Resources.Disconnect16);
            RemoveFromCkt_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.Disconnect32);
            if (useHelpCategory)
            {
                RemoveFromCkt_Button.SetContextualHelp(ContextualHelpObject);
            }
            PushButton MergeCkts_Button = CircuitingTools_button.AddPushButton(new PushButtonData("MergeCkts", "Merge/Move Circuits", localUpdateBridge2014, "Revit.GARRILOR.UpdateMergeCkts"));
            MergeCkts_Button.ToolTip = "Merge selected circuits or move all circuits to a new panel";
            MergeCkts_Button.Image = LoadBitmap(Ribbon.Properties.Resources.CktMove16);
            MergeCkts_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.CktMove32);
            if (useHelpCategory)
            {
                MergeCkts_Button.SetContextualHelp(ContextualHelpObject);
            } PushButton CktNameAndRating_Button = CircuitingTools_button.AddPushButton(new PushButtonData("CktNameAndRating", "SPARE Rating/Rename", localUpdateBridge2014, "Revit.GARRILOR.UpdateCktNameAndRating"));
            CktNameAndRating_Button.ToolTip = "Capitalize SPARE and SPACE names in schedules and set default breaker rating to 20A.";
            CktNameAndRating_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RFLogo16);
            CktNameAndRating_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RFLogo32);
            if (useHelpCategory)
            {
                CktNameAndRating_Button.SetContextualHelp(ContextualHelpObject);
            }
            PushButton HomeRunCreate_Button = CircuitingTools_button.AddPushButton(new PushButtonData("CreateHomeRuns", "Create Home Runs", localUpdateBridge2014, "Revit.GARRILOR.UpdateHomeRunCreator"));
            HomeRunCreate_Button.ToolTip = "Create a home run for each circuit in the view.";
            HomeRunCreate_Button.Image = LoadBitmap(Ribbon.Properties.Resources.HomeRunCreate16);

            HomeRunCreate_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.HomeRunCreate32);
            if (useHelpCategory)
            {
                HomeRunCreate_Button.SetContextualHelp(ContextualHelpObject);
            }

            // The circuit-tag updater is added last in the pulldown and for the marker domain
            // only.
            if (showReferenceDB)
            {
                PushButton MCktTag_Button = CircuitingTools_button.AddPushButton(new PushButtonData("CircuitTags", "Update Circuit Tags", localUpdateBridge2014, "Revit.GARRILOR.UpdateCircuitTagForSchedule"));
                MCktTag_Button.ToolTip = "Update Circuit Feeder Tags for Panel Schedules.";
                MCktTag_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.glogo32);
                MCktTag_Button.Image = LoadBitmap(Ribbon.Properties.Resources.glogo16);
            }
            // Power Suite needs the marker domain and a domain other than one excluded name. That
            // same excluded domain is the one CheckRibbonUpdates sends to a separate network ini.
            if (showReferenceDB && System.Environment.UserDomainName.ToUpper() != "GLUMACSH")
            {
                ribbonMEPPanel.AddSeparator();
                PushButtonData data_PowerSuite = new PushButtonData("PowerSuite", "Power Suite", localUpdateBridge2014, "Revit.GARRILOR.UpdatePowerSuite");



                PushButton PowerSuite_Button = ribbonMEPPanel.AddItem(data_PowerSuite) as PushButton;
                PowerSuite_Button.ToolTip = "Open Power Suite";
                PowerSuite_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.PowerSuiteLogo32b);
                PowerSuite_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RFLogo16);
            }

            ribbonMEPPanel.AddSeparator();

            // The light-tag pulldown has a small image only, because it sits in a two-item stack
            // with the fixture circuit tagger.
            PulldownButtonData data_PullDownElectricalFixtureSet = new PulldownButtonData("LightTag", "Tag Light Fixture");
            data_PullDownElectricalFixtureSet.ToolTip = "Place tags on Light Fixture (Uses parameters 'Length', 'Width', and 'Radius').  NOTE: Proper placement depends on the tool finding parameters named Length, Width, and/or Radius.";
            data_PullDownElectricalFixtureSet.Image = LoadBitmap(Ribbon.Properties.Resources.lightTypeSwitch_16);
            if (useHelpCategory)
            {

                data_PullDownElectricalFixtureSet.SetContextualHelp(ContextualHelpObject);
            }


            PushButtonData data_PullDownElecFixtureRotatable = new PushButtonData("ElecCktTag", "Elec Fixt Ckt Tagger", localUpdateBridge2014, "Revit.GARRILOR.UpdateElecFixtureCktTagger");
            data_PullDownElecFixtureRotatable.ToolTip = "Place circuit tags with a specified offset on Electrical Fixtures (e.g. receptacles)";
            data_PullDownElecFixtureRotatable.Image = LoadBitmap(Ribbon.Properties.Resources.ElecFixtTag16);
            if (useHelpCategory)
            {

                data_PullDownElecFixtureRotatable.SetContextualHelp(ContextualHelpObject);
            }
            IList<RibbonItem> StackedItems8List = ribbonMEPPanel.AddStackedItems(data_PullDownElectricalFixtureSet, data_PullDownElecFixtureRotatable);
            // Index 0 is the light-tag pulldown, the first of the two stacked items.
            PulldownButton LightTag_button = StackedItems8List[0] as PulldownButton;
            PushButton LightType_Button = LightTag_button.AddPushButton(new PushButtonData("TagTypeCircuitSwitch", "Type and Circuit-Switch", localUpdateBridge2014, "Revit.GARRILOR.UpdateMultiTagLightTypeSwitch"));
            LightType_Button.ToolTip = "Place Type and Circuit-Switch tags on Light Fixture.  NOTE: Proper placement depends on the tool finding parameters named Length, Width, and/or Radius.";
            LightType_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.lightTypeSwitch_32);
            LightType_Button.Image = LoadBitmap(Ribbon.Properties.Resources.lightTypeSwitch_16);
            if (useHelpCategory)
            {

                LightType_Button.SetContextualHelp(ContextualHelpObject);
            }
            PushButton LightTagLightType_Button = LightTag_button.AddPushButton(new PushButtonData("TagType", "Type", localUpdateBridge2014, "Revit.GARRILOR.UpdateMultiTagLightType"));
            LightTagLightType_Button.ToolTip = "Place Type tag on Light Fixture.  NOTE: Proper placement depends on the tool finding parameters named Length, Width, and/or Radius.";
            LightTagLightType_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.lightType_32);
            LightTagLightType_Button.Image = LoadBitmap(Ribbon.Properties.Resources.lightType_16);
            if (useHelpCategory)
            {
                LightTagLightType_Button.SetContextualHelp(ContextualHelpObject);
            }
            #endregion

            // Training panel for the marker domain only.
            if (showReferenceDB)
            {
                string TrainingToolsPanel = "Training";
                RibbonPanel ribbonTrainingPanel = application.CreateRibbonPanel(RFToolsName, TrainingToolsPanel);

                ButtonData data_Survey = new PushButtonData("Survey", "Update Training", localUpdateBridge2014, "Revit.GARRILOR.UpdateTrainingSurvey");
                PushButton surveyModeler_Button = ribbonTrainingPanel.AddItem(data_Survey) as PushButton;
                surveyModeler_Button.ToolTip = "Update my training survey and review training to be completed.";
                surveyModeler_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.Survey32);
                surveyModeler_Button.Image = LoadBitmap(Ribbon.Properties.Resources.Survey16);
            }

            // Settings panel only for users outside both named domains.
            if (useHelpCategory == true)
            {
                //Settings

                string RFToolsSettingsPanel = "Settings";
                RibbonPanel ribbonUpdatePanel = application.CreateRibbonPanel(RFToolsName, RFToolsSettingsPanel);

                // Get Updates is the one command loaded from this ribbon assembly's own path
                // instead of the Bridge; Licensing below still uses the chosen Bridge.
                ButtonData data_MUpdateWeb = new PushButtonData("Updates", "Get Updates", Assembly.GetExecutingAssembly().Location, "Revit.GARRILOR.ManualUpdatesCheck");
                PushButton MUpdateWeb_Button = ribbonUpdatePanel.AddItem(data_MUpdateWeb) as PushButton;
                MUpdateWeb_Button.ToolTip = "Check for updates.";
                MUpdateWeb_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.RF_Download32);
                MUpdateWeb_Button.Image = LoadBitmap(Ribbon.Properties.Resources.RF_Download16);
                // Help is set without a flag test because this whole panel already requires
                // useHelpCategory.
                MUpdateWeb_Button.SetContextualHelp(ContextualHelpObject);

                ButtonData data_MLicense = new PushButtonData("License", "Licensing/\nActivation", localUpdateBridge2014, "Revit.GARRILOR.UpdateLicenseInfo");
                PushButton MLicenseInfo_Button = ribbonUpdatePanel.AddItem(data_MLicense) as PushButton;
                MLicenseInfo_Button.ToolTip = "View or activate your license information.";
                MLicenseInfo_Button.LargeImage = LoadBitmap(Ribbon.Properties.Resources.key32);
                MLicenseInfo_Button.Image = LoadBitmap(Ribbon.Properties.Resources.key16);
                MLicenseInfo_Button.SetContextualHelp(ContextualHelpObject);
            }

        }

        /// <summary>
        /// Converts an embedded System.Drawing bitmap into the WPF BitmapSource that ribbon images
        /// need.
        /// </summary>
        private BitmapSource LoadBitmap(System.Drawing.Bitmap source)
        {
            // GetHbitmap allocates a new GDI bitmap each call that the caller must release.
            IntPtr hBitmap = source.GetHbitmap();
            try
            {
                return Imaging.CreateBitmapSourceFromHBitmap(hBitmap,
                                                             IntPtr.Zero,
                                                             Int32Rect.Empty,
                                                             BitmapSizeOptions.FromEmptyOptions());
            }
            finally
            {
                // Runs in finally, so the handle is freed even if the conversion throws; without
                // it every icon load would hold one GDI handle for the rest of the session.
                DeleteObject(hBitmap);
            }
        }
        /// <summary>
        /// Syncs from a network share by write time. The local updater UI exe in the bundle's
        /// Contents folder is kept no older than the share's copy. That exe is then launched if the
        /// share holds a newer Ribbon DLL, which ends the check, or else a newer Bridge DLL.
        /// Versions are never compared, only last write times.
        /// </summary>
        public void CheckRibbonUpdates()
        {
            DateTime UpdatetDateNum = default(DateTime);
            DateTime UpdatetDateCurrent = default(DateTime);
            string commonApplicationAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);

            // Bundle folder under the machine-wide application data folder, where the ribbon and
            // Bridge DLLs this method compares are expected.
            string LocalBundleFolder = commonApplicationAppData + "\\Autodesk\\ApplicationPlugins\\LorvoVex2014.bundle\\";
            string PowerSuitePathLocalPopup = null;
            PowerSuitePathLocalPopup = LocalBundleFolder + "Contents\\UpdateUI2014.exe";

            // Stays empty when the share ini has no base-path key, and File.Exists then reports
            // false for it.
            string PowerSuitePathNetworkPopup = "";
            string pathofCommonBridge = null;

            string pathofNetworkBridge = null;

            string iniPath = null;
            // One named domain reads its own ini; every other caller of this method reads the
            // default share ini.
            if (System.Environment.UserDomainName.ToUpper() == "GLUMACSH")
            {
                iniPath = "\\\\fileserver2.example\\Data\\GARNETRA RESOURCE\\STANDARDS\\Revit\\Tools\\AddIns\\_Installer\\RFToolsShanghai.ini";
            }
            else
            {
                iniPath = "\\\\fileserver1.example\\Revit\\Tools\\AddIns\\_Installer\\RFTools.ini";

            }


            if (File.Exists(iniPath))
            {
                try
                {
                    // Refreshes a local copy of the network ini on each run; a failed copy is
                    // ignored and the read below goes ahead.
                    System.IO.File.Copy(iniPath, "C:\\Revit\\Common\\RFTools.ini", true);
                }
                catch
                {

                }
                // Closing the StreamReader in finally also closes this FileStream.
                FileStream fileSys4 = new FileStream(iniPath, FileMode.Open, FileAccess.Read);
                StreamReader readerJ = new StreamReader(fileSys4);
                string textLine2;
                string BaseDir;
                BaseDir = "";
                try
                {
                // Every line is scanned, so when the key occurs more than once the last match sets
                // BaseDir.
                while ((textLine2 = readerJ.ReadLine()) != null)
                {


                    int rvt2014Index;
                    rvt2014Index = textLine2.IndexOf("[2014AddinsNetworkPath]=");
                    if (rvt2014Index != -1)
                    {
                        // Substring(24) drops the 24-character key and works only when the key
                        // starts the line: a line "[2014AddinsNetworkPath]=P" gives "P". BaseDir
                        // must end with a separator because file names are appended to it
                        // directly.
                        BaseDir = textLine2.Substring(24);

                        PowerSuitePathNetworkPopup = BaseDir + "UpdateUI2014.exe";
                    }



                }
                }
                finally
                {
                    readerJ.Close();
                }
                // With both copies present, the network exe overwrites the local one only when the
                // local one is older, i.e. Compare gives -1; an equal or newer local copy is kept.
                // The switch lists the -1, 0 and 1 values DateTime.Compare returns.
                if (File.Exists(PowerSuitePathLocalPopup) && File.Exists(PowerSuitePathNetworkPopup))
                {
                    UpdatetDateCurrent = File.GetLastWriteTime(PowerSuitePathLocalPopup);
                    UpdatetDateNum = File.GetLastWriteTime(PowerSuitePathNetworkPopup);

                    int netDiffNums = DateTime.Compare(UpdatetDateCurrent, UpdatetDateNum);
                    switch (netDiffNums)
                    {
                        case 0:
                            break;
                        case 1:
                            break;
                        case -1:
                            File.Copy(PowerSuitePathNetworkPopup, PowerSuitePathLocalPopup, true);
                            break;

                    }

                }
                else if (File.Exists(PowerSuitePathNetworkPopup))
                {

                    // With only the network exe present it is copied in, and the launches below
                    // use this local copy.
                    File.Copy(PowerSuitePathNetworkPopup, PowerSuitePathLocalPopup, true);
                }

                // Without a local updater exe nothing can be launched, so both DLL checks are
                // skipped.
                if (!File.Exists(PowerSuitePathLocalPopup))
                {
                    return;
                }

                // Compares this ribbon DLL in the bundle with the share's copy.
                // File.GetLastWriteTime returns the earliest file-time value for a missing file,
                // so a missing local DLL counts as older. With an empty BaseDir the network path
                // is just "2014Ribbon.dll", resolved against the current directory.
                pathofCommonBridge = LocalBundleFolder + "Contents\\" + VersionYear + "Ribbon.dll";
                pathofNetworkBridge = BaseDir + VersionYear + "Ribbon.dll";
                UpdatetDateCurrent = File.GetLastWriteTime(pathofCommonBridge);
                if (File.Exists(pathofNetworkBridge))
                {
                    UpdatetDateNum = File.GetLastWriteTime(pathofNetworkBridge);

                    int netDiffNums = DateTime.Compare(UpdatetDateCurrent, UpdatetDateNum);
                    switch (netDiffNums)
                    {
                        case 0:
                            //File is current
                            break;
                        case 1:
                            //File is current
                            break;
                        // Launching the updater UI returns at once, so the Bridge check below
                        // cannot start a second instance.
                        case -1:
                            var updateProcess = new Process();
                            updateProcess.StartInfo.FileName = PowerSuitePathLocalPopup;
                            updateProcess.Start();


                            return;

                    }

                }
                // Same test for the Bridge DLL, reached only when the Ribbon DLL was not older;
                // here the updater starts without a return, and nothing follows it.
                pathofCommonBridge = LocalBundleFolder + "Contents\\" + VersionYear + "Bridge.dll";
                pathofNetworkBridge = BaseDir + VersionYear + "Bridge.dll";
                UpdatetDateCurrent = File.GetLastWriteTime(pathofCommonBridge);
                if (File.Exists(pathofNetworkBridge))
                {
                    UpdatetDateNum = File.GetLastWriteTime(pathofNetworkBridge);

                    switch (DateTime.Compare(UpdatetDateCurrent, UpdatetDateNum))
                    {
                        case 0:
                            //File is current
                            break;
                        case 1:
                            //File is current
                            break;
                        case -1:
                            var updateProcess = new Process();
                            updateProcess.StartInfo.FileName = PowerSuitePathLocalPopup;
                            updateProcess.Start();
                            //An update is available.

                            break;

                    }

                }
            }
            else
            {
                // Network ini not reachable: when C:\Revit\Common\FilePaths.ini exists,
                // RFTools.ini is rewritten from the embedded resource text in place of the network
                // copy.
                string pathAndFile = null;
                pathAndFile = "C:\\Revit\\Common\\FilePaths.ini";
                if (File.Exists(pathAndFile))
                {
                    System.IO.File.WriteAllText("C:\\Revit\\Common\\RFTools.ini", Ribbon.Properties.Resources.RFTools);



                }
            }





        }

        /// <summary>
        /// Returns the bare file name of an existing file, or an empty string. Only backslash
        /// counts as a separator, and a null argument throws at Trim.
        /// </summary>
        public static string ExtractFilename(string filepath)
        {
            // A path ending in a backslash names a folder and gives empty. The trim applies only
            // to this test, and later steps use the untrimmed text.
            if (filepath.Trim().EndsWith("\\"))
                return string.Empty;
            int slash = filepath.LastIndexOf('\\');
            // With no backslash, the name is looked up in the current directory and returned
            // unchanged if found there.
            if (slash == -1)
            {
                if (File.Exists(Environment.CurrentDirectory + Path.DirectorySeparatorChar + filepath))
                    return filepath;
                else return string.Empty;
            }
            else
            {
                // With a backslash, the text after the last one is returned only if the full path
                // exists, e.g. an existing "C:\A\b.txt" gives "b.txt".
                if (File.Exists(filepath))
                    return filepath.Substring(slash + 1);
                else return string.Empty;
            }
        }
    }
}
