Imports System.Reflection
Imports System.Xml
Imports TeamPublisherHelper

''' <summary>
''' fMappings' own grid logic over the FarPoint stand-in, on a form that is created and never shown.
''' Its list fields are those of a list with Title (Text), Description (internal name Body, Note) and
''' Due Date (DateTime).
''' </summary>
Public Class MappingsGridTests
    Implements IDisposable

    Private objCloser As New cDialogCloser
    ''' <summary>
    ''' The form is created but never shown; its grid and fields are set up by hand in the
    ''' constructor.
    ''' </summary>
    Private objForm As New fMappings

    Public Sub New()
        Dim objFields As New cSharePointFields
        Dim objDoc As New XmlDocument

        ' The grid is set up first, then the three list fields are built from "internal
        ' name|display name|type" records, stored under their internal name and injected into the
        ' private objListFields.
        fncCall("subSetupGrid")
        For Each strField As String In {"Title|Title|Text", "Body|Description|Note", "Due|Due Date|DateTime"}
            Dim arrParts() As String = Split(strField, "|")
            Dim objNode As XmlElement = objDoc.CreateElement("Field")
            Dim objField As New cSharePointField
            objNode.SetAttribute("Name", arrParts(0))
            objNode.SetAttribute("DisplayName", arrParts(1))
            objNode.SetAttribute("Type", arrParts(2))
            objField.FromXML(objNode)
            objFields.dicList.Add(objField.Name, objField)
        Next
        GetType(fMappings).GetField("objListFields", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(objForm, objFields)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objForm.Dispose()
        objCloser.Dispose()
    End Sub

    ''' <summary>
    ''' Any instance method, public or not, is called by name; an exception thrown inside it reaches
    ''' the test wrapped in a TargetInvocationException.
    ''' </summary>
    Private Function fncCall(ByVal strMethod As String, ByVal ParamArray arrArgs() As Object) As Object
        Return GetType(fMappings).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(objForm, arrArgs)
    End Function

    Private Function fncControl(ByVal strName As String) As Object
        Return GetType(fMappings).GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm)
    End Function

    ''' <summary>
    ''' Fills the grid as LoadFields does: one "field|type|user defined|SharePoint caption" a row.
    ''' </summary>
    Private Sub subRows(ByVal ParamArray arrRows() As String)
        ' The rows go into a zero-based rows×4 object array set at cell (1,1), and MaxRows is then
        ' cut to the row count; three rows give a 3×4 array and MaxRows 3.
        Dim objGrid As AxFPUSpreadADO.AxfpSpread = fncControl("FPS")
        Dim arrCells As Object = New Object(arrRows.Length - 1, 3) {}
        Dim intRow, intCol As Integer

        For intRow = 0 To arrRows.Length - 1
            For intCol = 0 To 3
                arrCells(intRow, intCol) = Split(arrRows(intRow), "|")(intCol)
            Next
        Next
        objGrid.SetArray(1, 1, arrCells)
        objGrid.MaxRows = arrRows.Length
    End Sub

    Private Function fncCell(ByVal intCol As Integer, ByVal intRow As Integer) As String
        Dim vText As Object = ""
        CType(fncControl("FPS"), AxFPUSpreadADO.AxfpSpread).GetText(intCol, intRow, vText)
        Return CStr(vText)
    End Function

    <Fact>
    Public Sub Save_RefusesTwoOutlookFieldsOnOneTextFieldAndStoresNothing()
        ' Categories is mapped to " Title " with spaces, and the conflict with Subject is still
        ' found, so captions are compared without surrounding spaces; Body's empty caption leaves
        ' it unmapped.
        subRows("Subject|Text|False|Title", "Categories|Text|False| Title ", "Body|Note|False|")

        fncCall("cmdSave_Click", Nothing, EventArgs.Empty)

        Assert.Equal("'Subject' and 'Categories' cannot be mapped to the same SharePoint field." & vbNewLine &
                     "You can map multiple Outlook fields to a single SharePoint field having a note data type (eg. description field) only!",
                     CType(fncControl("lblWarning"), Label).Text)
        ' Only the two rows with a caption reach objMappings, and the empty closer shows no dialog
        ' was opened.
        Assert.Equal({"Subject", "Categories"}, objForm.objMappings.dicList.Keys)
        Assert.Equal("Title", objForm.objMappings.dicList("Categories").SharePointField)
        Assert.Empty(objCloser.Closed)
    End Sub

    <Fact>
    Public Sub DuplicateFields_LetsSeveralOutlookFieldsShareANoteField()
        Dim objMappings As New cMappings
        ' Subject and Body both map to Body, a Note field, and Categories maps to Due; the empty
        ' result means sharing a Note field is no conflict.
        objMappings.FromString("Subject;Body:Body;Body:Categories;Due")

        Assert.Equal("", fncCall("DuplicateFields", objMappings))
    End Sub

    <Fact>
    Public Sub ApplyMappings_ShowsSavedFieldsByCaptionAndCountsThoseStillInTheList()
        subRows("Body|Note|False|", "Categories|Text|False|", "Subject|Text|False|")
        objForm.ConfigureListSetting = New cConfiguredList With {.Mappings = New cMappings}
        ' Lowercase "subject" still finds the Subject row, so names match without regard to case;
        ' Categories maps to "Removed", which is not a list field.
        objForm.ConfigureListSetting.Mappings.FromString("subject;Title:Body;Body:Categories;Removed")

        fncCall("ApplyMappings", False, True)

        ' Column 4 shows captions: Body's internal name gives "Description", Categories stays
        ' blank, and the warning counts 2 of the 3 saved pairs applied.
        Assert.Equal({"Description", "", "Title"}, {fncCell(4, 1), fncCell(4, 2), fncCell(4, 3)})
        Assert.Equal("Only 2 mapped fields association applied out of 3", CType(fncControl("lblWarning"), Label).Text)
    End Sub

End Class
