/*
 * Exercises the ribbon add-in from outside. The tests cover its OnShutdown writing an update ini,
 * the manual update-check command run through the host, and two ini helpers of a routine class
 * reached only by reflection. The first two tests share the Updates folder under the user's
 * Documents folder, and the assembly attribute turns off parallel runs so they do not race over
 * it. The ini and model files are fresh temp files, so those tests leave nothing for the others to
 * see.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.Revit.UI;
using Revit.GARRILOR;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class RibbonTests
{
    // test.sh gives each run a fresh Documents folder (HOME) on a C: path, as a Windows profile has.
    static readonly string Updates = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFTools Files", "Updates");
    /// <summary>
    /// Folder of the test assembly, where the updater executable is expected beside the built
    /// add-in. The update-check test compares its output against the copy here.
    /// </summary>
    static readonly string Build = Path.GetDirectoryName(typeof(RibbonTests).Assembly.Location);
    /// <summary>
    /// Looked up by name in the ribbon assembly rather than referenced. Call below invokes its
    /// public static methods through it, so a null here makes every Call throw.
    /// </summary>
    static readonly Type Routines = typeof(GARRILORRibbon).Assembly.GetType("Revit.GARRILOR.FileRoutines");

    static string Model()
    {
        // Writes a minimal model with one Level element to a new temp file. Host.Run saves back
        // over it, so each call gets a file of its own.
        var path = Path.GetTempFileName();
        File.WriteAllText(path, "<model title=\"T\"><element id=\"1\" class=\"Level\" name=\"Level 1\"/></model>");
        return path;
    }

    [Fact]
    public void OnShutdownWritesTheVersionsAndStartsNoUpdaterWhenTheWebIsOlder()
    {
        // Removes any Updates folder a previous run left, so the ini read next can only have been
        // written by this OnShutdown.
        if (Directory.Exists(Updates)) Directory.Delete(Updates, true);
        var app = new UIControlledApplication(new Autodesk.Revit.ApplicationServices.ControlledApplication());
        Assert.Equal(Result.Succeeded, new GARRILORRibbon().OnShutdown(app));
        var ini = File.ReadAllLines(Path.Combine(Updates, "Updates2014.ini"));
        // Whole-file comparison, so both the order of the five keys and the [key]=value form must
        // match.
        Assert.Equal(new[] { "[2014ParameterXfmr]=1.0.2.15", "[2014AddIns]=1.0.2.14", "[2014Bridge]=1.0.2.06", "[2014FormGraph]=1.0.2.0", "[2014Ribbon]=1.0.2.01" }, ini);
        Assert.False(File.Exists(Path.Combine(Updates, "2014RFToolsWebUpdater.exe")));
    }

    [Fact]
    public void GetUpdatesWritesTheUpdaterIntoTheUpdatesFolder()
    {
        // Runs the update-check command through the host with a fresh model, and the host starts
        // and stops the ribbon around it.
        var output = RevitHost.Host.Run(Model(), "2014Ribbon.dll", "Revit.GARRILOR.ManualUpdatesCheck");
        // The host's startup line is expected to report Failed with no panels, while the command
        // itself still succeeds.
        Assert.Contains("OnStartup: Failed (0 ribbon panels)", output);
        Assert.Contains("Result: Succeeded", output);
        // Byte-for-byte equal to the updater in the build folder, so the command must have copied
        // that file into Updates.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Build, "2014RFToolsWebUpdater.exe")), File.ReadAllBytes(Path.Combine(Updates, "2014RFToolsWebUpdater.exe")));
    }

    static object Call(string name, params object[] args)
    {
        return Routines.GetMethod(name, BindingFlags.Public | BindingFlags.Static).Invoke(null, args);
    }

    [Fact]
    public void UpdateIniReadsNothingForAMissingKeyOrFile()
    {
        var ini = Path.GetTempFileName();
        File.WriteAllLines(ini, new[] { "[2014Bridge]=1.0.2.06" });
        // A key absent from an existing file and a file that does not exist both give an empty
        // string, not null or an exception.
        Assert.Equal("", Call("GetValueFromUpdateIni", "2014AddIns", ini));
        Assert.Equal("", Call("GetValueFromUpdateIni", "2014Bridge", ini + ".missing"));
        Assert.Equal("1.0.2.06", Call("GetValueFromUpdateIni", "2014Bridge", ini));
    }

    [Fact]
    public void WriteorCreateReplacesAnExistingKeyAndAppendsANewOne()
    {
        var ini = Path.GetTempFileName();
        File.WriteAllLines(ini, new[] { "[2014Bridge]=1.0.2.06", "[2014AddIns]=1.0.2.14" });
        // Replacing keeps the key on its own line, and a key not yet present is appended at the
        // end, as the expected three lines show.
        Call("WriteorCreateValueAndIni", ini, "2014Bridge", "1.0.2.07");
        Call("WriteorCreateValueAndIni", ini, "UpdateVersionToSkip", "x");
        Assert.Equal(new[] { "[2014Bridge]=1.0.2.07", "[2014AddIns]=1.0.2.14", "[UpdateVersionToSkip]=x" }, File.ReadAllLines(ini));
    }
}
