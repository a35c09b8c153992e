Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.ExtensibleStorage

#Region "File IO Stuff"
Module FileRoutines

    ''' <summary>
    ''' Looks up a key in a fixed INI file, chosen by the user's domain, and returns the value text.
    ''' It returns an empty string when the file or the key is missing, and the Get... path helpers
    ''' below rely on that empty result to fall back to their defaults.
    ''' </summary>
    Public Function GetValueFromIni(ByVal ParameterName As String) As String
        Dim ParameterEntry As String = ""
        Dim ParameterValue As String
        Dim TempParameterValue As String
        Dim IniPathToRead As String = ""

        ' Users whose upper-cased domain name matches the branch domain read the branch's own INI;
        ' everyone else reads the main office INI.
        If System.Environment.UserDomainName.ToUpper = "BRANCHDOMAIN" Then
            IniPathToRead = "\\fileserver2.example\Data\CAD RESOURCE\STANDARDS\Revit\Tools\AddIns\_Installer\RFToolsShanghai.ini"
        Else
            IniPathToRead = "\\fileserver1.example\Revit\Tools\AddIns\_Installer\RFTools.ini"
        End If

        ParameterValue = ""
        TempParameterValue = ""
        ' Dir returns an empty string when nothing matches the path, so an absent or unreachable
        ' file skips the read and leaves the result empty.
        If Not Dir(IniPathToRead) = "" Then               ' Check file exists.
            Dim fileReader As List(Of String) = New List(Of String)

            ' Read in the source file.
            Dim fileText As [String]() = System.IO.File.ReadAllLines(IniPathToRead)

            ' Load the string array into the list.
            fileReader.AddRange(fileText)

            ' Clear the array.
            Array.Clear(fileText, 0, fileText.Length)

            ' Find the parameter name in the file and get the value
            For n = 0 To fileReader.Count - 1
                ' The first line that contains '[name]=' anywhere in it wins, and later duplicates
                ' are ignored. There is no section handling: the bracketed name is itself the key.
                If InStr(fileReader(n), "[" & ParameterName & "]=") Then
                    ' Mid counts from 1 and assumes the key starts the line. For 'Foo' (3
                    ' characters) in '[Foo]=bar', the value starts at 3 + 4 = 7, past '[', the
                    ' name, ']' and '=', which gives 'bar'.
                    TempParameterValue = Mid(fileReader(n), Len(ParameterName) + 4)
                    Exit For
                End If
            Next
            ' Stays empty when no line matched, or when the matching line has nothing after the
            ' '='.
            ParameterValue = TempParameterValue
        Else
            ' does not exist so use defaults
            ' don't have a way to create a file if it doesnt already exist
        End If

        GetValueFromIni = ParameterValue

    End Function

    ''' <summary>
    ''' Same lookup as GetValueFromIni, but against a caller-supplied INI path instead of the one
    ''' chosen by domain.
    ''' </summary>
    Public Function ReadValueFromIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String
        Dim ParameterEntry As String = ""
        Dim ParameterValue As String
        Dim TempParameterValue As String

        ParameterValue = ""
        TempParameterValue = ""
        ' A missing file yields an empty string and nothing is created here, so a caller that
        ' needs the file must create it first, for example through WriteorCreateValueAndIni.
        If Not Dir(INIPathToRead) = "" Then               ' Check file exists.

            Dim fileReader As List(Of String) = New List(Of String)

            ' Read in the source file.
            Dim fileText As [String]() = System.IO.File.ReadAllLines(INIPathToRead)

            ' Load the string array into the list.
            fileReader.AddRange(fileText)

            ' Clear the array.
            Array.Clear(fileText, 0, fileText.Length)

            ' Find the parameter name in the file and get the value
            For n = 0 To fileReader.Count - 1
                If InStr(fileReader(n), "[" & ParameterName & "]=") Then
                    ' Same offset rule as above: Len(name) + 4 skips the '[name]=' prefix when
                    ' that prefix starts the line.
                    TempParameterValue = Mid(fileReader(n), Len(ParameterName) + 4)
                    Exit For
                End If
            Next
            ParameterValue = TempParameterValue
        Else
            ' this should have already been done in a bigger app
        End If

        ReadValueFromIni = ParameterValue

    End Function

    ''' <summary>
    ''' Sets a key by rewriting the whole file: it reads all lines, replaces the first line matching
    ''' '[name]=' or appends a new one, then writes every line back. It returns True on every path
    ''' that completes, and read or write errors surface as exceptions instead.
    ''' </summary>
    Public Function WriteorCreateValueAndIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean
        'Creates or rewrites a value in the INI file
        'if file or Parameter Value does not exist, it will create it.
        'if the value exists, it will be rewritten
        Dim fileReader As List(Of String) = New List(Of String)
        Dim fileText As [String]()
        Dim n As Integer
        Dim Index As Integer
        Dim textToWrite As IEnumerable(Of String)
        Dim ValueIndex As Integer
        Dim LineIndex As Integer

        If System.IO.File.Exists(IniFilePath) Then
            ' Read in the source file.
            fileText = System.IO.File.ReadAllLines(IniFilePath)

            ' Load the string array into the list.
            fileReader.AddRange(fileText)

            ' Clear the array.
            Array.Clear(fileText, 0, fileText.Length)

            ' -1 marks 'not found', since 0 is a valid line index.
            ValueIndex = -1
            LineIndex = 0

            ' see if we can find the line we want changed
            ' Find the parameter name in the file and get the value
            For n = 0 To fileReader.Count - 1
                ' Uses the same containment test as the readers, so the line replaced here is the
                ' one they would read back.
                If InStr(fileReader(n), "[" & ParameterName & "]=") Then
                    ValueIndex = n
                    Exit For
                End If
            Next

            ' Appending at Count keeps the existing lines and their order. Replacing rewrites the
            ' whole matched line, so anything else on it is dropped.
            If ValueIndex = -1 Then
                ' we couldnt find it, then write it at the end
                fileReader.Insert(fileReader.Count, "[" & ParameterName & "]=" & ValueToWrite)
            Else
                'we did find it, so replace it
                fileReader(ValueIndex) = "[" & ParameterName & "]=" & ValueToWrite
            End If

            fileText = fileReader.ToArray
            ' Next change the tmp file to the INI file with updated strings
            textToWrite = TryCast(fileText, System.Collections.Generic.IEnumerable(Of String))
            ' The file is written as UTF-16 (Encoding.Unicode) with a byte order mark, which
            ' ReadAllLines in the readers detects. The encoding an existing file had before is not
            ' kept.
            System.IO.File.WriteAllLines(IniFilePath, textToWrite, System.Text.Encoding.Unicode)
            WriteorCreateValueAndIni = True
        Else

            ' file does not exist... add the line and create a new file.
            fileReader.Add("[" & ParameterName & "]=" & ValueToWrite)
            ' With no file, the output is this single line; WriteAllLines creates the file but not
            ' a missing folder, which raises an exception.
            fileText = fileReader.ToArray
            ' Next change the tmp file to the INI file with updated strings
            textToWrite = TryCast(fileText, System.Collections.Generic.IEnumerable(Of String))
            System.IO.File.WriteAllLines(IniFilePath, textToWrite, System.Text.Encoding.Unicode)
            WriteorCreateValueAndIni = True
        End If

    End Function

    ''' <summary>
    ''' The folder comes from the ParameterWriterFolder key, with a fixed share path as the default.
    ''' That default ends in a backslash, ready to have the file name from
    ''' GetParameterWriterFileName appended.
    ''' </summary>
    Public Function GetParameterWriterFolder() As String
        'parameter writer needs to be in the installer folder as an xlsm file.
        GetParameterWriterFolder = GetValueFromIni("ParameterWriterFolder")
        ' An empty result covers a missing INI, a missing key and a key with no value alike.
        If GetParameterWriterFolder = "" Then
            GetParameterWriterFolder = "\\fileserver3.example\Revit\Tools\Shared Parameters\"
        End If
    End Function

    ''' <summary>
    ''' File name of the parameter writer workbook, taken from ParameterWriterFileName or a fixed
    ''' default.
    ''' </summary>
    Public Function GetParameterWriterFileName() As String
        'parameter writer needs to be in the installer folder as an xlsm file.
        GetParameterWriterFileName = GetValueFromIni("ParameterWriterFileName")
        If GetParameterWriterFileName = "" Then
            GetParameterWriterFileName = "Shared Parameter Writer.xlsm"
        End If
    End Function

    ''' <summary>
    ''' Full path of the shared parameter text file, taken from SharedParameterFilePath or a fixed
    ''' default on the shared server.
    ''' </summary>
    Public Function GetSharedParameterFilePath() As String

        GetSharedParameterFilePath = GetValueFromIni("SharedParameterFilePath")
        If GetSharedParameterFilePath = "" Then
            GetSharedParameterFilePath = "\\fileserver3.example\Revit\Tools\Shared Parameters\_COMPANY MASTER.txt"
        End If

    End Function

End Module

#End Region

#Region "Load Fixture Family Options"
''' <summary>
''' Class that sets all the parameters to overwritable, so we can update the company families across all projects.
''' </summary>

Friend Class FamilyOption
    Implements IFamilyLoadOptions

    ''' <summary>
    ''' Revit calls this when the family being loaded already exists in the document. Setting
    ''' overwriteParameterValues and returning True lets the load go ahead and replace the existing
    ''' parameter values, whether or not the family is in use.
    ''' </summary>
    Public Function OnFamilyFound(ByVal familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        overwriteParameterValues = True
        Return True
    End Function

    ''' <summary>
    ''' For a nested shared family already in the document, returning True lets the load continue,
    ''' while source and overwriteParameterValues are left as Revit passed them.
    ''' </summary>
    Public Function OnSharedFamilyFound(ByVal sharedFamily As Family, ByVal familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        Return True
    End Function
End Class
#End Region

Namespace My.Resources
''' <summary>
'''   A strongly-typed resource class, for looking up localized strings, etc.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module Resources

    ''' <summary>
    ''' Created on the first access of ResourceManager and reused after that.
    ''' </summary>
    Private resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Nothing by default, in which case lookups use the current thread's UI culture.
    ''' </summary>
    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is built once, for the embedded resource set named
            ' Revit.GARRILOR.Resources in this assembly.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend ReadOnly Property Default_Revit_Keynotes() As String
        Get
            ' Text resources come back through GetString and follow resourceCulture.
            Return ResourceManager.GetString("Default_Revit_Keynotes", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' GetObject returns Nothing for a missing resource, so these Byte() properties return Nothing
    ''' rather than throwing. A resource of another type stored under the same name makes CType
    ''' throw.
    ''' </summary>
    Friend ReadOnly Property Electrical_Fixture_Tag__G_() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Electrical_Fixture_Tag__G_", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property Lighting_Fixture_Tag_Circuit_and_Switch__G_() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Lighting_Fixture_Tag_Circuit_and_Switch__G_", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property Lighting_Fixture_Tag_Type_Mark__G_() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("Lighting_Fixture_Tag_Type_Mark__G_", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property ManageViews() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ManageViews", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property ParameterSchedulerTemplates() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("ParameterSchedulerTemplates", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property RevisionSheetList() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("RevisionSheetList", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property RGV_importlineweights_dwg_default_txt_migrated() As String
        Get
            Return ResourceManager.GetString("RGV_importlineweights_dwg_default_txt_migrated", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property RoomsToCreate() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("RoomsToCreate", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property

    Friend ReadOnly Property View_And_Sheet_Creator_Data() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject("View_And_Sheet_Creator_Data", resourceCulture)
            Return CType(obj, Byte())
        End Get
    End Property
End Module
End Namespace
