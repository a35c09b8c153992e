/*
 * Keeps a versions file named Updates<year>.ini in the RFTools Files\Updates folder under the
 * user's Documents, one line per entry shaped [<year><tool>]=<version>, for example
 * [2014Bridge]=1.0.2.06. CreateNewUpdateIni writes the default set. GetValueFromUpdateIni looks up
 * one key, and WriteorCreateValueAndIni replaces or appends one entry. Both take the file path
 * from the caller and match a key by substring, so the first matching line wins.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using System.Windows.Forms;
using System.IO;

namespace Revit.GARRILOR
{
    static class FileRoutines
    {
        //This is a hard stop whenever new releases are built.  Must change this from 2014 to 20XX of release.
        const string VersionYear = "2014";

        //This creates a new Updates ini file in the users local app data folder.
        public static void CreateNewUpdateIni()
        {
            string AppDataPath = null;
            AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            string RFToolsUpdateFolder = null;
            RFToolsUpdateFolder = AppDataPath + "\\RFTools Files\\Updates\\";
            //Make sure it exists and create it if not
            Directory.CreateDirectory(RFToolsUpdateFolder);
            string UpdatesIniPath = null;
            UpdatesIniPath = RFToolsUpdateFolder + "Updates" + VersionYear + ".ini";
            // FileMode.Create truncates an existing file, so every earlier entry is replaced by
            // the five defaults below.
            FileStream UpdatesIni = new FileStream(UpdatesIniPath, FileMode.Create, FileAccess.Write);
            StreamWriter UpdatesIniWriter = new StreamWriter(UpdatesIni);

            UpdatesIniWriter.WriteLine("[" + VersionYear + "ParameterXfmr]=1.0.2.15");
            UpdatesIniWriter.WriteLine("[" + VersionYear + "AddIns]=1.0.2.14");
            UpdatesIniWriter.WriteLine("[" + VersionYear + "Bridge]=1.0.2.06");
            UpdatesIniWriter.WriteLine("[" + VersionYear + "FormGraph]=1.0.2.0");
            UpdatesIniWriter.WriteLine("[" + VersionYear + "Ribbon]=1.0.2.01");

            UpdatesIniWriter.Close();
        }

        //This reads Updates.ini
        public static string GetValueFromUpdateIni(string ParameterName, string INIPathToRead)
        {
            // An empty string is returned both when the file is missing and when no line holds the
            // key, so callers cannot tell the two apart.
            string Value = null;
            Value = "";

            if (File.Exists(INIPathToRead))
            { 
            Array IniAsArray = null;
            List<string> IniAsList = new List<string>();
            //Read file into an Array
            IniAsArray = File.ReadAllLines(INIPathToRead);
            //Convert Array to List
            IEnumerable<string> Ila = null;
            Ila = IniAsArray as IEnumerable<string>;
            IniAsList.AddRange(Ila);
            //if value exists, read value
            Array.Clear(IniAsArray, 0, IniAsArray.Length);
            for (int j = 0; j <= IniAsList.Count - 1; j++)
            {
                if (IniAsList[j].Contains("[" + ParameterName + "]="))
                {
                    Value = IniAsList[j].Substring((ParameterName.Length + 3));
                    break;
                }
            }
            }
            return Value;
        }

        //This rewrites values, adds new parameters, or adds a new ini if one doesn't exist based on users AppData user ini.
        public static void WriteorCreateValueAndIni(string IniFilePath, string ParameterName, string ValueToWrite)
        {
            List<string> IniAsList = new List<string>();
            Array IniAsArray = null;
            // Unlike CreateNewUpdateIni, this routine creates no folder, so the containing
            // directory must already exist or the write throws.
            if (File.Exists(IniFilePath))
            {
                //Read file into an Array
                IniAsArray = File.ReadAllLines(IniFilePath);
                //Convert Array to List
                IEnumerable<string> Ila = null;
                Ila = IniAsArray as IEnumerable<string>;
                IniAsList.AddRange(Ila);
                //if value exists, overwrite value
                Array.Clear(IniAsArray, 0, IniAsArray.Length);
                int Lineindex = 0;
                Lineindex = -1; // Starting value so we can tell if it got updated or not.
                for (int j = 0; j <= IniAsList.Count - 1; j++)
                {
                    if (IniAsList[j].Contains("[" + ParameterName + "]="))
                    {
                        Lineindex = j;
                        break;
                    }
                }

                // When the key is absent the entry is appended after the last line; otherwise only
                // the first matching line is replaced and any later duplicates stay.
                if (Lineindex == -1)
                {
                    IniAsList.Insert(IniAsList.Count, "[" + ParameterName + "]=" + ValueToWrite);
                }
                else
                {
                    IniAsList[Lineindex] = "[" + ParameterName + "]=" + ValueToWrite;
                }
                IniAsArray = IniAsList.ToArray();
                IEnumerable<string> Ila1 = null;
                Ila1 = IniAsArray as IEnumerable<string>;
                // Rewrites the whole file as UTF-16, while CreateNewUpdateIni writes the
                // StreamWriter default UTF-8; File.ReadAllLines reads both, detecting UTF-16 by
                // its byte order mark.
                File.WriteAllLines(IniFilePath, Ila1, System.Text.Encoding.Unicode);
            }
            else
            {
                // A missing file is created holding only this one entry, not the defaults from
                // CreateNewUpdateIni.
                IniAsList.Add("[" + ParameterName + "]=" + ValueToWrite);
                IniAsArray = IniAsList.ToArray();
                IEnumerable<string> Ila3 = null;
                Ila3 = IniAsArray as IEnumerable<string>;
                File.WriteAllLines(IniFilePath, Ila3, System.Text.Encoding.Unicode);
            }
        }
    }
}
