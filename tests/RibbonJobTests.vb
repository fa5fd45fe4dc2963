''' <summary>
''' Tests the ribbon's edit and refresh callbacks, called with controls built as Excel passes them.
''' Edit opens frmMain1 loaded from the active sheet's stored query, or with defaults when there is
''' none. Refresh writes the stored query into the active sheet again. OpenQueryForm is shared with
''' QueryFormTests.
''' </summary>
Public Class RibbonJobTests
    ''' <summary>Presses the ribbon's edit button and returns the query form that it opened.</summary>
    Public Shared Function OpenQueryForm() As frmMain1
        Ribbon.btnUpdateComment_OnAction(New RibbonControl With {.Id = "btnUpdateComment", .Tag = "Edit"})
        ' Other forms may still be open, so the newest frmMain1 is the last one in OpenForms.
        Return Application.OpenForms.OfType(Of frmMain1)().Last()
    End Function

    <Fact>
    Public Sub J2_EditButtonOpensTheFormWithTheStoredQueryOrTheDefaults()
        Dim strMessage As String = ""
        ' A western quarterly export gives the form a stored query with calendar flag 0.
        ExportTests.Export("Q", False, "2023Q2", "2024Q1", True, strMessage, ExportTests.ITEM_INDEX, ExportTests.ITEM_FOOD)
        Using f As frmMain1 = OpenQueryForm()
            Assert.Equal("Q", f.cboPeriod.SelectedValue)
            Assert.Equal("0", f.cboDateKind.SelectedValue)
            Assert.Equal("2023Q2", f.cboDateBeg.Text)
            Assert.Equal("2024Q1", f.cboDateEnd.Text)
            ' Entries rebuilt from the stored query read "name:dimension", with an empty dimension
            ' for the index item. This differs from the "：" entries made by picking in the form.
            Assert.Equal(New Object() {"工業生產指數:", "製造業產值:食品製造業"}, f.lstSelected.Items.Cast(Of Object)())
            ' Seven entries match the seven period codes used across these tests.
            Assert.Equal(7, f.cboPeriod.Items.Count)
        End Using
        ' The new active sheet has no stored query, so the next form opens on its defaults.
        Excel.Worksheets.Add()
        Using f As frmMain1 = OpenQueryForm()
            Assert.Equal("M", f.cboPeriod.SelectedValue)
            Assert.Equal("民國", f.cboDateKind.Text)
            ' The data ends in 114/12; the default range is 13 entries back from there.
            Assert.Equal("114/12", f.cboDateEnd.Text)
            Assert.Equal("113/12", f.cboDateBeg.Text)
            Assert.Empty(f.lstSelected.Items)
            Assert.Equal({"工業生產", "貿易及商業", "金融"}, f.tvItem1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        End Using
    End Sub

    <Fact>
    Public Sub J10_RefreshButtonWritesTheStoredQueryAgainAndLeavesOtherSheets()
        Dim strMessage As String = ""
        Dim objSheet = ExportTests.Export("M", True, "11301", "11302", True, strMessage, ExportTests.ITEM_INDEX)
        objSheet.Cells(2, 2).Value = 0
        objSheet.Cells(3, 1).Value = "x"
        ' A user's own note is no part of the stored query.
        objSheet.Cells(5, 3).AddComment("待核對")
        Ribbon.btnRefreshSheet_OnAction(New RibbonControl With {.Id = "btnRefreshSheet", .Tag = "Refresh"})
        ' The refresh puts back both the zeroed figure and the overwritten date.
        Assert.Equal(New Object() {115.72D, 117.38D}, ExportTests.Column(objSheet, 2))
        Assert.Equal({"11301", "11302"}, ExportTests.Column(objSheet, 1))

        objSheet = Excel.Worksheets.Add()
        objSheet.Cells(1, 1).Value = "x"
        ' This sheet has no stored query, so refresh leaves its content alone and adds no notes.
        Ribbon.btnRefreshSheet_OnAction(New RibbonControl With {.Id = "btnRefreshSheet", .Tag = "Refresh"})
        Assert.Equal("x", objSheet.Cells(1, 1).Value)
        Assert.Null(objSheet.Cells(2, 1).Value)
        Assert.Equal(0, objSheet.Comments.Count)
    End Sub
End Class
