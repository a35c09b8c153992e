Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Background worker that wil transfer parameters
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents TransferArrayBackgroundWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Display text property for use by the Silent Installer
    ''' </summary>
    Public Property TextProperty() As String
        Get
            ' Hands back the backing field unchanged; the constructor resets it to an empty string
            ' after InitializeComponent, so it reads "" until something assigns a new value.
            Return TextPropertyVariable
        End Get
        Set(ByVal value As String)
            ' Stores the value as given, with no validation or trimming.
            TextPropertyVariable = value
        End Set
    End Property

    ''' <summary>
    ''' Finds a window based on its title (modified from http://www.vbforums.com/showthread.php?300017-How-do-you-find-or-GetHWND-of-another-form)
    ''' </summary>
    ''' <param name="Title">Window title</param>
    ''' <returns>Window handle, if found</returns>
    ''' <remarks></remarks>
    Function FindWindowByTitle(ByVal Title As String) As IntPtr
        ' Scans every running process and returns the main window handle of the first one whose
        ' window title contains Title as a case-sensitive substring, so a partial title is enough
        ' and the first match in process order wins.
        For Each p As Process In Process.GetProcesses
            If p.MainWindowTitle.Contains(Title) Then
                Dim handle As IntPtr = p.MainWindowHandle
                Return handle
            End If
        Next
        ' When no title matches, Nothing for an IntPtr is IntPtr.Zero, so callers should compare
        ' the result with IntPtr.Zero to detect "not found".
        Return Nothing
    End Function

    ' Misc. variables
    Public CheckString As String = ""
    Public ErrorString As String = ""
    ''' <summary>
    ''' New String(500) {} makes 501 slots (indices 0 through 500), each Nothing until filled.
    ''' </summary>
    Public ErrorFamilies As String() = New String(500) {}
    Public errorCount As Integer = 0
    Public TypeName As String = ""
    Public FamilyName As String = ""
    ''' <summary>
    ''' Stays False while InitializeComponent builds the controls and the purge list is pre-checked;
    ''' the constructor sets it True only as its final step, so code that runs during construction
    ''' can see the form is not ready yet.
    ''' </summary>
    Public FinishedInitializing As Boolean = False
    ''' <summary>
    ''' A Revit API ElementSet that starts empty; elements are added to it rather than the field
    ''' being replaced.
    ''' </summary>
    Public ElementsToModify As New Autodesk.Revit.DB.ElementSet
    ''' <summary>
    ''' List of elements that are supposed to be modified, but whose parameters cannot be modified if errors occur
    ''' </summary>
    ''' <remarks></remarks>
    Public LinkedElementsToModify As New Autodesk.Revit.DB.ElementSet

    ''' <summary>
    ''' List of instance errors for a given element
    ''' </summary>
    ''' <remarks></remarks>
    Public InstanceErrorsList As List(Of String) = New List(Of String)
    Public DebugID As String = ""
    Public DontRunRefresh As Boolean = False

    ''' <summary>
    ''' If geometry file should be exported as well
    ''' </summary>
    ''' <remarks></remarks>
    Public ExportGeometryFile As Boolean = False


    ''''''''''''''''''''''''''''''''
    ''' IMPORT AND EXPORT TO EXCEL
    ''''''''''''''''''''''''''''''''

#Region "ExcelExport"

    ''' <summary>
    ''' Each form instance creates its own lock object, so any SyncLock on it only coordinates
    ''' threads working against the same form, such as the background worker and the UI thread.
    ''' </summary>
    Private _lockObject As Object = New Object()

#End Region


    ''' <summary>
    ''' The order matters: the Revit command data is stored first, then InitializeComponent creates
    ''' the controls, and only then can the header text be reset and the purge list be changed,
    ''' because PurgeItemsListBox and its items exist only after InitializeComponent.
    ''' </summary>
    Public Sub New(ByVal revit As Autodesk.Revit.UI.ExternalCommandData)
        ' This call is required by the designer.
        RevitData = revit

        InitializeComponent()
        ' variable that can be displayed in the header of the form
        TextPropertyVariable = ""

        'set items here
        Dim i As Integer
        ' The loop walks indices 0 to Count - 1; if the designer added no items, the upper bound
        ' is -1 and the body never runs.
        For i = 0 To PurgeItemsListBox.Items.Count - 1
            ' Every entry except the one whose text is exactly "Ceiling Plans" is checked. For
            ' example, with three items and "Ceiling Plans" at index 1, indices 0 and 2 are
            ' checked and index 1 keeps whatever state the designer gave it. The <> comparison is
            ' exact, so a differently cased or spaced entry would be checked too.
            If PurgeItemsListBox.Items(i).ToString() <> "Ceiling Plans" Then
                PurgeItemsListBox.SetItemChecked(i, True)
            End If
        Next
        ' Add any initialization after the InitializeComponent() call.

        FinishedInitializing = True
    End Sub

End Class
