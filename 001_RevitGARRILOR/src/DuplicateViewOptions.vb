Imports System
Imports System.DateTime

''' <summary>
''' Collects the duplication type and view-name text from the form's controls into backing fields
''' that the caller reads through properties after the form closes. StatusCancel starts True, and
''' only the Duplicate button sets it False, so closing the window any other way reports a cancel.
''' The other values are filled in only by the Duplicate button, so they keep their empty or False
''' defaults unless StatusCancel is False. Plain duplication is reported as WithDetailing and
''' AsDependent both False.
''' </summary>
Public Class DuplicateViewOptions

    ''' <summary>
    ''' Starts True so a form closed from its title bar, with neither button clicked, still reads as
    ''' cancelled.
    ''' </summary>
    Private StatusCancelVariable As Boolean = True
    Private WithDetailingVariable As Boolean = False
    Private AsDependentVariable As Boolean = False

    Private FindTextVariable As String = ""
    Private ReplaceWithTextVariable As String = ""
    Private PrefixTextVariable As String = ""
    Private SuffixTextVariable As String = ""

    Public Property StatusCancel As Boolean

        Get

            Return StatusCancelVariable

        End Get

        Set(ByVal value As Boolean)

            StatusCancelVariable = value

        End Set

    End Property


    Public Property WithDetailing As Boolean

        Get

            Return WithDetailingVariable

        End Get

        Set(ByVal value As Boolean)

            WithDetailingVariable = value

        End Set

    End Property


    Public Property AsDependent As Boolean

        Get

            Return AsDependentVariable

        End Get

        Set(ByVal value As Boolean)

            AsDependentVariable = value

        End Set

    End Property


    Public Property FindText As String

        Get

            Return FindTextVariable

        End Get

        Set(ByVal value As String)


        End Set

    End Property


    Public Property ReplaceWithText As String

        Get

            Return ReplaceWithTextVariable

        End Get

        Set(ByVal value As String)


        End Set

    End Property


    Public Property PrefixText As String

        Get

            Return PrefixTextVariable

        End Get

        Set(ByVal value As String)


        End Set

    End Property


    Public Property SuffixText As String

        Get

            Return SuffixTextVariable

        End Get

        Set(ByVal value As String)


        End Set

    End Property


    Private Sub DuplicateViewOptions_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click

        ' Set explicitly because the public StatusCancel setter may have changed it before the
        ' form was shown.
        StatusCancelVariable = True

        Me.Close()

    End Sub


    Private Sub DuplicateButton_Click(sender As System.Object, e As System.EventArgs) Handles DuplicateButton.Click

        StatusCancelVariable = False

        PrefixTextVariable = PrefixTextBox.Text

        SuffixTextVariable = SuffixTextBox.Text

        FindTextVariable = FindTextBox.Text

        ReplaceWithTextVariable = ReplaceWithTextBox.Text

        ' The three radio buttons share one group box, so at most one of these two is True;
        ' Duplicate leaves both False.
        AsDependentVariable = DupAsDependentRadioButton.Checked

        WithDetailingVariable = DupWithDetailingRadioButton.Checked

        Me.Close()

    End Sub


End Class
