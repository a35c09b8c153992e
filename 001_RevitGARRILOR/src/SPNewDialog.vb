Public Class SPNewDialog
    Private CreatedSPInfo As PSched2.ParameterInfo
    Public Property CreatedSP As PSched2.ParameterInfo
        Get
            Return CreatedSPInfo
        End Get
        Set(value As PSched2.ParameterInfo)

        End Set
    End Property
    ''' <summary>
    ''' Builds a fresh ParameterInfo on each OK click, so CreatedSP stays Nothing unless OK was
    ''' clicked. Only the name, data type, group-under and instance/type choice come from the
    ''' controls. GUID, group name, group number, template name and ParamToReplace are set to empty
    ''' strings, Visible to "1" and MapToElecConnector to "0", all as strings.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        CreatedSPInfo = New PSched2.ParameterInfo
        CreatedSPInfo.GUID = ""
        ' The combo text is taken as typed, so it need not match a listed item.
        CreatedSPInfo.DataType = DataTypeComboBox.Text
        CreatedSPInfo.GroupName = ""
        CreatedSPInfo.GroupNumber = ""
        CreatedSPInfo.GroupUnder = GroupUnderComboBox.Text
        ' Both radio buttons sit in GroupBox1, so exactly one is checked; Instance starts checked,
        ' and anything other than Instance is recorded as "Type".
        If InstanceRadioButton.Checked Then
            CreatedSPInfo.InstanceOrType = "Instance"
        Else
            CreatedSPInfo.InstanceOrType = "Type"
        End If
        CreatedSPInfo.Name = NameBox.Text
        ' Source records the Windows account name of the current user.
        CreatedSPInfo.Source = Environment.UserName.ToString
        CreatedSPInfo.TemplateName = ""
        CreatedSPInfo.Visible = "1"
        CreatedSPInfo.ParamToReplace = ""
        CreatedSPInfo.MapToElecConnector = "0"
        Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    Private Sub SPNewDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form is made visible and queued window messages are processed before the lists below
        ' are filled.
        Me.Show()
        Application.DoEvents()

        ' The data type choices are the member names of the Revit ParameterType enumeration.
        ' Because the combo is Sorted, they appear alphabetically whatever their enum order.
        Dim dataTypes() As String = System.Enum.GetNames(GetType(Autodesk.Revit.DB.ParameterType))
        For Each Item As String In dataTypes
            Me.DataTypeComboBox.Items.Add(Item)
        Next
        ' Preselects TEXT as the default data type.
        DataTypeComboBox.Text = "TEXT"

        ' Clearing first keeps the list to exactly these entries. Sorting makes the order of the
        ' Add calls irrelevant.
        GroupUnderComboBox.Items.Clear()
        GroupUnderComboBox.Items.Add("ADSK_MODEL_PROPERTIES")
        GroupUnderComboBox.Items.Add("ANALYSIS_RESULTS")
        GroupUnderComboBox.Items.Add("ANALYTICAL_ALIGNMENT")
        GroupUnderComboBox.Items.Add("ANALYTICAL_MODEL")
        GroupUnderComboBox.Items.Add("CONSTRAINTS")
        GroupUnderComboBox.Items.Add("CONSTRUCTION")
        GroupUnderComboBox.Items.Add("DATA")
        GroupUnderComboBox.Items.Add("DIMENSIONS")
        GroupUnderComboBox.Items.Add("ELECTRICAL")
        GroupUnderComboBox.Items.Add("ELECTRICAL_CIRCUITING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_ENGINEERING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_LIGHTING")
        GroupUnderComboBox.Items.Add("ELECTRICAL_LOADS")
        GroupUnderComboBox.Items.Add("ENERGY_ANALYSIS")
        GroupUnderComboBox.Items.Add("FIRE_PROTECTION")
        GroupUnderComboBox.Items.Add("GENERAL")
        GroupUnderComboBox.Items.Add("GRAPHICS")
        GroupUnderComboBox.Items.Add("GREEN_BUILDING")
        GroupUnderComboBox.Items.Add("IDENTITY_DATA")
        GroupUnderComboBox.Items.Add("IFC")
        GroupUnderComboBox.Items.Add("LIGHT_PHOTOMETRICS")
        GroupUnderComboBox.Items.Add("MATERIALS")
        GroupUnderComboBox.Items.Add("MECHANICAL")
        GroupUnderComboBox.Items.Add("MECHANICAL_AIRFLOW")
        GroupUnderComboBox.Items.Add("MECHANICAL_LOADS")
        GroupUnderComboBox.Items.Add("OTHER")
        GroupUnderComboBox.Items.Add("OVERALL_LEGEND")
        GroupUnderComboBox.Items.Add("PHASING")
        GroupUnderComboBox.Items.Add("PLUMBING")
        GroupUnderComboBox.Items.Add("REBAR_ARRAY")
        GroupUnderComboBox.Items.Add("REBAR_SYSTEM_LAYERS")
        GroupUnderComboBox.Items.Add("SEGMENTS_FITTINGS")
        GroupUnderComboBox.Items.Add("SLAB_SHAPE_EDIT")
        GroupUnderComboBox.Items.Add("STRUCTURAL")
        GroupUnderComboBox.Items.Add("STRUCTURAL_ANALYSIS")
        GroupUnderComboBox.Items.Add("TEXT")
        GroupUnderComboBox.Items.Add("TITLE")
        GroupUnderComboBox.Items.Add("VISIBILITY")
        GroupUnderComboBox.Text = "OTHER"

        ' Puts the cursor in the name box, since the other fields already hold defaults.
        NameBox.Focus()
    End Sub
End Class
