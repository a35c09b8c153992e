''' <summary>
''' The office ini lookups every bridge uses (missing from these sources). GetValueFromIni reads the
''' same domain-chosen network ini, the same way, as 001's FileRoutines.GetValueFromIni (Extensions.vb),
''' which is Friend in 2014AddIns.dll and out of the bridge's reach.
''' </summary>
Public Class CommonRoutines

    Public Function GetValueFromIni(ByVal ParameterName As String) As String
        Dim IniPathToRead As String
        If System.Environment.UserDomainName.ToUpper = "BRANCHDOMAIN" Then
            IniPathToRead = "\\fileserver2.example\Data\CAD RESOURCE\STANDARDS\Revit\Tools\AddIns\_Installer\RFToolsShanghai.ini"
        Else
            IniPathToRead = "\\fileserver1.example\Revit\Tools\AddIns\_Installer\RFTools.ini"
        End If
        Return FileRoutines.GetValueFromUpdateIni(ParameterName, IniPathToRead)
    End Function

    ''' <summary>The network copy of a dll: the ini's [2014AddinsNetworkPath]= folder and the dll name, or "" when none is set.</summary>
    Public Function GetNetworkPathForDll(ByVal dllName As String) As String
        Dim folder As String = GetValueFromIni("2014AddinsNetworkPath")
        If folder = "" Then Return ""
        Return folder & dllName
    End Function

End Class
