Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The accessors read and write the backing field with no check, so Nothing can be stored and
    ''' returned. The setter keeps the exact list reference it is given.
    ''' </summary>
    Public Property PickedListOfElementsElementMap() As List(Of ElementMap)
        Get
            Return PickedListOfElementsElementMapVariable
        End Get
        Set(value As List(Of ElementMap))
            PickedListOfElementsElementMapVariable = value
        End Set
    End Property

    ''' <summary>
    ''' This property follows the same pass-through pattern for a single map. Setting it raises no
    ''' event and refreshes no control.
    ''' </summary>
    Public Property PickedElementsElementMap As ElementMap
        Get
            Return PickedElementsElementMapVariable
        End Get
        Set(value As ElementMap)
            PickedElementsElementMapVariable = value
        End Set
    End Property

    ''' <summary>
    ''' StatusCommand is a plain string slot whose accessors neither trim nor validate, so Nothing
    ''' and an empty string are kept exactly as given.
    ''' </summary>
    Public Property StatusCommand As String
        Get
            Return StatusCommandVariable
        End Get
        Set(value As String)
            StatusCommandVariable = value
        End Set
    End Property
End Class
