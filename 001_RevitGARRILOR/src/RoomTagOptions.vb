Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Dialog whose choices are copied into private fields only when OK is clicked, so the caller reads
''' them through the properties after the form closes; until then they keep the defaults below.
''' </summary>
Public Class RoomTagOptions
    Private StatusCancelVariable As Boolean = False
    Private UseHostRoomsVariable As Boolean = False
    Private PurgeExistingTagsVariable As Boolean = False
    Private RoomTagFamilyAndTypeVariable As String = ""

    ''' <summary>
    ''' Returns the combo box text captured on OK, or an empty string if OK was never clicked.
    ''' </summary>
    Public Property RoomTagFamilyAndType() As String
        Get
            Return RoomTagFamilyAndTypeVariable
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' Set to True only by Cancel; OK resets it to False.
    ''' </summary>
    Public Property StatusCancel() As Boolean
        Get
            Return StatusCancelVariable
        End Get
        Set(ByVal value As Boolean)
            StatusCancelVariable = value
        End Set
    End Property
    Public Property UseHostRooms() As Boolean
        Get
            Return UseHostRoomsVariable
        End Get
        Set(ByVal value As Boolean)
            UseHostRoomsVariable = value
        End Set
    End Property
    Public Property PurgeExistingTags() As Boolean
        Get
            Return PurgeExistingTagsVariable
        End Get
        Set(ByVal value As Boolean)
            PurgeExistingTagsVariable = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the control states into the backing fields before closing, so the values stay
    ''' readable through the properties after Close.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        StatusCancelVariable = False
        UseHostRoomsVariable = TagHostRoomsRadioButton.Checked
        PurgeExistingTagsVariable = PurgeExistingRadioButton.Checked
        RoomTagFamilyAndTypeVariable = RoomTagTypeComboBox.Text
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only host rooms may use "Tag All Not Tagged". Choosing linked rooms disables it and forces
    ''' purge, so the disabled option can never remain selected.
    ''' </summary>
    Private Sub TagHostRoomsRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TagHostRoomsRadioButton.CheckedChanged
        If TagHostRoomsRadioButton.Checked Then
            TagAllNotTaggedRadioButton.Enabled = True
        Else
            TagAllNotTaggedRadioButton.Enabled = False
            PurgeExistingRadioButton.Checked = True
        End If
    End Sub
End Class
