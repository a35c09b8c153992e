' Tests of 2014Bridge.dll: its licence check, the licence dialog and the hand-on to 2014AddIns,
' run through the host example, plus direct calls into its Friend modules by reflection. The
' constructor clears the stored licence section before every test, so each test starts from no
' trial. The Status tests first call get_status once to store a trial, then change the stored
' values and check the returned code: 2 while the trial runs and 3 when blocked.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Xunit

' The bridge (002, 2014Bridge.dll): its licence check, Licensing/Activation and hand-on, run from the host example;
' the trial's branches of Mac2.get_status and FileRoutines' ini and lock checks (Friend modules, by reflection).
Public Class BridgeTests
    Shared ReadOnly Bridge As Assembly = GetType(Revit.GARRILOR.UpdateLicenseInfo).Assembly
    Shared ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "bridge-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' GetMethod looks up by name alone and Invoke passes no instance, which suits the module's
    ''' Shared methods.
    ''' </summary>
    Shared Function M(moduleName As String, name As String, ParamArray args() As Object) As Object
        Return Bridge.GetType("Revit.GARRILOR." & moduleName).GetMethod(name).Invoke(Nothing, args)
    End Function

    Shared Function Status() As Integer
        ' On a cleared registry the first call stores a new trial, so tests call this once before
        ' they change the stored values.
        Return M("Mac2", "get_status", "14", True)
    End Function

    ' A new machine: no trial or key stored yet.
    Sub New()
        Try
            ' DeleteSetting throws when the section does not exist yet, which is why the exception
            ' is swallowed.
            DeleteSetting("DALTAVEX14")
        Catch
        End Try
    End Sub

    ' Runs a bridge class on two levels with Level 1's plan active; the first dialog answer is the ribbon's error box.
    Shared Function Run(cls As String, ParamArray dialogs() As XElement) As String
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, cls & ".xml")
        Call <model title="Tower" path=<%= Path.Combine(Dir, "Tower.rvt") %> activeView="10">
                 <element id="1" class="ProjectInfo" category="OST_ProjectInformation" units="DUT_MILLIMETERS"/>
                 <element id="2" class="Level" name="Level 1" category="OST_Levels" elevation="0"/>
                 <element id="3" class="Level" name="Level 2" category="OST_Levels" elevation="12"/>
                 <element id="5" class="ViewFamilyType" name="3D View" viewFamily="ThreeDimensional"/>
                 <element id="10" class="ViewPlan" name="Level 1" category="OST_Views" viewType="FloorPlan" level="2"/>
                 <element id="20" class="Wall" name="Basic Wall" category="OST_Walls" level="2" curve="0,0,0 40,0,0"/>
                 <dialog/><%= dialogs %>
             </model>.Save(file)
        ' Joining the output with line feeds lets the tests match text that spans several output
        ' lines.
        Return String.Join(vbLf, RevitHost.Host.Run(file, "2014Bridge.dll", "Revit.GARRILOR." & cls))
    End Function

    <Fact> Public Sub NewMachineStartsA30DayTrialBeforeTheCommand()
        Dim lines = Run("UpdateShowSelection")
        Assert.Contains("""RF Tools License"": You have 30 days left", lines)
        ' The trial key is written to the registry during the command.
        Assert.NotEqual("", GetSetting("DALTAVEX14", "reg_key", "Reg_num"))
    End Sub

    <Fact> Public Sub TamperedTrialOpensTheLicenceFormAndStops()
        Status()
        ' This stores an IDD value built from next year in hex, so the saved date lies ahead of
        ' today's clock.
        SaveSetting("DALTAVEX14", "reg_key", "IDD", "101" & Hex(Today.Year + 1))
        ' The two extra answers acknowledge the tamper message and then close the licence form.
        Dim lines = Run("UpdateShowSelection", <dialog/>, <dialog button="Close"/>)
        Assert.Contains("date on this computer has been tampered with", lines)
        Assert.Contains("""License Information"" -> Close" & vbLf & "Result: Succeeded", lines)
    End Sub

    <Fact> Public Sub LicensingShowsTheRequestCodeAndRefusesAWrongKey()
        ' The answers, in order, press the request button, acknowledge the box showing the code,
        ' and activate with a key that does not match.
        Dim lines = Run("UpdateLicenseInfo", <dialog button="Request User Registration Key"/>, <dialog/>,
                        <dialog button="Activate Registration" set="RegCodeEntry=0123456789ABCDEF0123456789ABCDEF0123456789ABCDEF0D"/>)
        Dim code = Regex.Match(lines, "request code: ([0-9A-F]+) to").Groups(1).Value
        ' Two random digits per MAC digit, the year's two digits and the shift digit.
        Assert.Equal(3 * CStr(M("Mac2", "GetMAC")).Replace(" ", "").Length + 3, code.Length)
        Assert.Contains("""RF Tools Licensing"": Incorrect registration.", lines)
    End Sub

    <Fact> Public Sub BridgeHandsItsMessageOnTo2014AddIns()
        Dim lines = Run("UpdateCreate3DViewsLevelOnly")
        ' Without 2014AddIns.dll beside the bridge, LoadFrom fails, and the host reports the
        ' FileNotFoundException as a failed result.
        If File.Exists(Bridge.Location.Replace("2014Bridge.dll", "2014AddIns.dll")) Then
            Assert.Contains("view made: View3D 21 ""Level 1_Section Box_", lines)
            Assert.DoesNotContain("Level 2_", lines)
        Else
            Assert.Contains("Result: Failed (the command threw FileNotFoundException", lines)
        End If
    End Sub

    ' A command's failure message comes back through the bridge: Free Move's second pick is an object, not a point.
    <Fact> Public Sub BridgeHandsTheCommandsFailureMessageBack()
        Directory.CreateDirectory(Dir)
        Dim file = Path.Combine(Dir, "FreeMove.xml")
        Call <model title="Tower" activeView="10" selection="20">
                 <element id="2" class="Level" name="Level 1" elevation="0"/>
                 <element id="10" class="ViewPlan" name="Level 1" viewType="FloorPlan" level="2"/>
                 <element id="20" class="Wall" name="Basic Wall" level="2" curve="0,0,0 40,0,0"/>
                 <pick kind="point" xyz="0,0,0"/><pick kind="object" id="20"/>
                 <dialog/>
             </model>.Save(file)
        ' The scripted second pick is an object where a point is expected, and the command's
        ' message comes back through HandOn's copy of args.
        Assert.Contains("Result: Failed (The next scripted pick is a object", String.Join(vbLf, RevitHost.Host.Run(file, "2014Bridge.dll", "Revit.GARRILOR.UpdateFreeMove")))
    End Sub

    <Fact> Public Sub StatusIsTrialWhileTheTrialRuns()
        Assert.Equal(2, Status())
        ' A second call returns the same code, so checking the status does not use up the trial.
        Assert.Equal(2, Status())
    End Sub

    <Fact> Public Sub StatusBlocksWhenTheClockIsSetBack()
        Status()
        SaveSetting("DALTAVEX14", "reg_key", "IDD", "101" & Hex(Today.Year + 1))
        Assert.Equal(3, Status())
    End Sub

    <Fact> Public Sub StatusBlocksAnExpiredTrial()
        Status()
        ' Moves the stored trial's start year (the 12th key digit) back centuries.
        Dim key As String = GetSetting("DALTAVEX14", "reg_key", "Reg_num")
        ' The key's last hex digit, less 12, gives the shift. The rest of the key is unshifted,
        ' has one character changed, and is shifted back with the shift digit re-appended.
        Dim shift = CInt("&H" & key.Substring(key.Length - 1)) - 12
        Dim plain = CStr(M("Mac2", "ByteArrayToHexString", M("Mac2", "CircularBitShiftLeft", M("Mac2", "HexStringToByteArray", key.Remove(key.Length - 1)), shift))).ToCharArray()
        plain(22) = "6"c
        key = CStr(M("Mac2", "ByteArrayToHexString", M("Mac2", "CircularBitShiftRight", M("Mac2", "HexStringToByteArray", New String(plain)), shift))).ToUpper & key.Substring(key.Length - 1)
        SaveSetting("DALTAVEX14", "reg_key", "Reg_num", key)
        Assert.Equal(3, Status())
    End Sub

    <Theory, InlineData("1234"), InlineData("XYZXYZD"), InlineData("0123D")>
    Public Sub StatusBlocksAMalformedKey(key As String)
        ' These keys are too short, not hex, or both.
        SaveSetting("DALTAVEX14", "reg_key", "Reg_num", key)
        Assert.Equal(3, Status())
    End Sub

    <Fact> Public Sub UpdateIniValuesAndFileLocks()
        Directory.CreateDirectory(Dir)
        Dim ini = Path.Combine(Dir, "Updates2014.ini")
        File.WriteAllLines(ini, {"[2014Bridge]=1.0.2.06", "[2014AddIns]=1.0.2.14"})
        Assert.Equal("1.0.2.14", M("FileRoutines", "GetValueFromUpdateIni", "2014AddIns", ini))
        Assert.Equal("", M("FileRoutines", "GetValueFromUpdateIni", "2014Ribbon", ini))
        ' A missing file gives "", not an exception.
        Assert.Equal("", M("FileRoutines", "GetValueFromUpdateIni", "2014AddIns", ini & ".missing"))
        Assert.False(M("FileRoutines", "FileInUse", ini))
        ' FileShare.None makes the file's lock visible to FileInUse until the Using block ends.
        Using open As New FileStream(ini, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.True(M("FileRoutines", "FileInUse", ini))
        End Using
    End Sub
End Class
