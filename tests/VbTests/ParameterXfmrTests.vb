Imports System.IO
Imports System.Xml.Linq
Imports Xunit

' Parameter Transformer (issue 13): from the host through the bridge (Updateparametermodifier) to
' 2014ParameterXfmr.dll, on the example model; the form's controls are scripted by <dialog> entries.
Public Class ParameterXfmrTests
    Function Run(answer As XElement) As XElement
        Dim model = XElement.Load(Path.Combine(AppContext.BaseDirectory, "..", "examples", "parameterxfmr.xml"))
        model.Elements("dialog").Last().ReplaceWith(answer)
        Dim file = Path.Combine(Path.GetTempPath(), "px-" & Guid.NewGuid().ToString("N") & ".xml")
        model.Save(file)
        RevitHost.Host.Run(file, "2014Bridge.dll", "Revit.GARRILOR.Updateparametermodifier")
        Return XElement.Load(file)
    End Function

    Function Mark(model As XElement, id As String) As String
        Return model.Elements("element").First(Function(e) e.@id = id).Elements("param").First(Function(p) p.@name = "Mark").@value
    End Function

    <Theory>
    <InlineData("contains", "fire", "30 32")>
    <InlineData("does not contain", "fire", "31")>
    <InlineData("begins with", "plain", "31")>
    <InlineData("ends with", "exit", "32")>
    Sub FilterByParameterSetsTheSelection(compare As String, value As String, expected As String)
        Dim result = Run(<dialog button="FilterSelectionButton" set=<%= "FilterByParamComboBox=Comments;FilterByCompareTypeComboBox=" & compare & ";FilterByValueTextBox=" & value %>/>)
        Assert.Equal(expected, result.@selection)
    End Sub

    <Fact>
    Sub SequentialNumbersWithZerosAndPrefix()
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Mark;RadioButton_sequential=true;textbox_startat=7;CheckBox_ForceZeros=true;TextBox_digits=3;CheckBox_Prefix=true;textbox_prefix=D-;RadioButton_InstanceOnly=true"/>)
        Assert.Equal({"D-007", "D-008", "D-009"}, {Mark(result, "30"), Mark(result, "31"), Mark(result, "32")})
    End Sub

    <Fact>
    Sub FixedValueIsWritten()
        Dim result = Run(<dialog button="Modify Parameters" set="TabControl1=TabPage2;textbox_byname=Mark;RadioButton_value=true;textbox_value=X1;RadioButton_InstanceOnly=true"/>)
        Assert.Equal({"X1", "X1", "X1"}, {Mark(result, "30"), Mark(result, "31"), Mark(result, "32")})
    End Sub
End Class
