Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.IO

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class SetRevitIniValues
    Implements IExternalCommand


    ''' <summary>
    ''' Asks for confirmation first, and on Cancel nothing is read or written. On OK, three keys are
    ''' read from the shared network ini and written one at a time into the current user's
    ''' Revit.ini. The command reports Succeeded in either case.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute


        Dim msgResult As DialogResult

        msgResult = MessageBox.Show("This will change the following settings in your ini files to match the standard network settings:" & ControlChars.NewLine _
                                    & ControlChars.NewLine & "Lookup Table Locations" & ControlChars.NewLine _
                                    & "Import Lineweights DWG file" & ControlChars.NewLine & "Imperial Library Location", _
                                    "Update Ini Files", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, _
                                    MessageBoxDefaultButton.Button1)

        If msgResult = System.Windows.Forms.DialogResult.OK Then
            Dim varLookupTableLocations As String
            Dim varDataLibraryLocations As String
            Dim varImportLineweights As String
            Dim varIniFilePath As String

            ' If the network file is unreachable or lacks a key, this returns an empty string, and
            ' the write below still stores it as a bare line such as "LookupTableLocation=".
            varLookupTableLocations = GetValueFromNetworkIni("LookupTableLocation")
            varDataLibraryLocations = GetValueFromNetworkIni("DataLibraryLocations")
            varImportLineweights = GetValueFromNetworkIni("ImportLineweightsNameDWG")

            ' The target is the per-user Revit.ini under the roaming application data folder. If
            ' that file does not exist, WriteValueToRevitIni returns False and the key is skipped
            ' without any message.
            varIniFilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\Revit\Autodesk Revit 2014\Revit.ini"

            WriteValueToRevitIni(varIniFilePath, "LookupTableLocation", varLookupTableLocations)
            WriteValueToRevitIni(varIniFilePath, "DataLibraryLocations", varDataLibraryLocations)
            WriteValueToRevitIni(varIniFilePath, "ImportLineweightsNameDWG", varImportLineweights)

            MsgBox("Done modifying the Revit.ini files.  Please close Revit and re-open to have the changes take affect in the interface.")


        End If


        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    ''' <summary>
    ''' Replaces the first line containing "ParameterName=" with "ParameterName=ValueToWrite", or
    ''' appends that line at the end when no line matches. It then rewrites the whole file using
    ''' Encoding.Unicode. If the file is missing it returns False and changes nothing.
    ''' </summary>
    Function WriteValueToRevitIni(ByVal IniFilePath As String, ByVal ParameterName As String, ByVal ValueToWrite As String) As Boolean
        ' Write a string to an INI file
        If Dir(IniFilePath) = "" Then
            Return False
        End If

        ' List the lines in the file.
        Dim my_list As New List(Of String)
        Dim OutputLines = System.IO.File.ReadAllLines(IniFilePath)
        my_list.AddRange(OutputLines)
        ' AddRange has already copied the strings into my_list, so clearing the array does not
        ' empty the list that is used below.
        Array.Clear(OutputLines, 0, OutputLines.Length)

        Dim FindLine As Integer = -1
        Dim NumOccurances As Integer = 0
        Dim i As Integer

        ' Find the first occurance of the parameter
        For i = 0 To my_list.Count - 1
            ' This is a substring test anywhere in the line, not only at its start. Only the first
            ' matching line is rewritten, and any later duplicates are left as they are.
            If InStr(my_list(i), ParameterName & "=") Then
                FindLine = i
                Exit For
            End If

        Next

        ' Write out the data
        If FindLine = -1 Then
            ' There is none so insert it.
            my_list.Insert(my_list.Count, ParameterName & "=" & ValueToWrite)
        Else
            ' There is one; replace the existing line with the new value
            my_list(FindLine) = ParameterName & "=" & ValueToWrite

        End If

        'Convert to writable Ienumerable
        OutputLines = my_list.ToArray
        Dim OutLines As IEnumerable(Of String) = TryCast(OutputLines, IEnumerable(Of String))

        'Write it out
        System.IO.File.WriteAllLines(IniFilePath, OutLines, System.Text.Encoding.Unicode)

        Return True


    End Function

    ''' <summary>
    ''' Builds the path of the shared values file and returns "" if that file does not exist or the
    ''' key is not found. Otherwise it returns the text after "ParameterName=" on the first line
    ''' containing it.
    ''' </summary>
    Function GetValueFromNetworkIni(ByVal ParameterName As String) As String
        ' Get a string from an INI file
        Dim IniFilePath As String
        Dim EmptyString As String
        Dim my_list As List(Of String)
        Dim lines As System.Array
        Dim NumLines As Integer
        Dim LineFound As Integer
        Dim i As Integer
        IniFilePath = FileRoutines.GetValueFromIni("2014AddinsNetworkPath")

        ' If the network ini file path has not been set then set it to this location
        If IniFilePath = "" Then
            ' The base folder is joined directly to a file name below, so it must end with a
            ' backslash, as this fallback does.
            IniFilePath = "\\fileserver.example\Revit\Tools\AddIns\Resources\2014Addins\"
        End If

        ' Get the filename change depending on whether it is Shanghai or anothher office.
        If Environment.UserDomainName.ToUpper = "GLUMACSH" Then
            ' Users in the GLUMACSH domain read a separate values file, and everyone else reads
            ' the default one.
            IniFilePath = IniFilePath & "Revit ini ValuesShanghai.ini"
        Else
            IniFilePath = IniFilePath & "Revit ini Values.ini"

        End If

        EmptyString = ""
        ' Setting the result before any check means every early exit yields an empty string rather
        ' than Nothing.
        GetValueFromNetworkIni = EmptyString
        If Dir(IniFilePath) = "" Then
            Exit Function
        End If

        ' List the lines in the file.
        my_list = New System.Collections.Generic.List(Of String)
        lines = System.IO.File.ReadAllLines(IniFilePath)
        my_list.AddRange(lines)
        Array.Clear(lines, 0, lines.Length)

        NumLines = my_list.Count - 1
        LineFound = -1

        ' Enumerate through the list. Find any line
        ' that contains the search text.
        For i = 0 To NumLines
            If InStr(my_list(i), ParameterName & "=") Then
                LineFound = i
                Exit For
            End If
        Next

        If LineFound > -1 Then
            ' Mid is 1-based, so starting at Len(ParameterName) + 2 skips the key and the equals
            ' sign. For "LookupTableLocation=C:\Tables" the key is 19 characters long, so the
            ' value starts at position 21, giving "C:\Tables". This holds only when the key begins
            ' the line.
            GetValueFromNetworkIni = Mid(my_list(LineFound), Len(ParameterName) + 2)
        End If


    End Function

End Class
