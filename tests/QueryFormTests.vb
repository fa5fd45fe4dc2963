Imports System.Reflection

''' <summary>The query form as the ribbon's edit button opens it, on an empty sheet.</summary>
Public Class QueryFormTests
    Implements IDisposable
    ''' <summary>
    ''' Drives frmMain1 the way a user would, on a new form for each test, because xUnit builds a
    ''' new instance of the class per test and Dispose closes the form afterwards. Tree clicks go
    ''' through ClickItem, which raises the TreeView's protected click handler by reflection.
    ''' Dimension checks are made by setting Checked directly. Modal windows are caught with
    ''' WhileModal, which polls with a timer while the action blocks inside ShowDialog. MessageOf
    ''' builds on it to read and answer message boxes. Selected reads back the list that an export
    ''' would use.
    ''' </summary>
    Private ReadOnly f As frmMain1

    ''' <summary>
    ''' The new sheet carries no stored query, so the form opens on its defaults.
    ''' </summary>
    Public Sub New()
        Excel.Worksheets.Add()
        f = RibbonJobTests.OpenQueryForm()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing each form keeps Application.OpenForms from filling up, since OpenQueryForm takes
        ' the last frmMain1 in it.
        f.Dispose()
    End Sub

    ''' <summary>Runs an action that may open a modal window; hands the first one to onModal, which closes it.</summary>
    Public Shared Sub WhileModal(ByVal action As Action, ByVal onModal As Action(Of Form))
        ' This is a Windows Forms timer, so Tick only runs while messages are pumped, that is,
        ' inside the modal loop that the action enters. If no modal window opens, the action
        ' returns, the timer is disposed and onModal is never called.
        Using objTimer As New Timer With {.Interval = 50}
            AddHandler objTimer.Tick, Sub()
                                          Dim objModal As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                                          If objModal Is Nothing Then Return
                                          ' The timer is stopped before onModal runs, so a later
                                          ' tick cannot handle the same window again. Only the
                                          ' first modal window is handled.
                                          objTimer.Stop()
                                          onModal(objModal)
                                      End Sub
            objTimer.Start()
            action()
        End Using
    End Sub

    ''' <summary>Runs an action and answers the message box it shows; returns its text, or Nothing.</summary>
    Public Shared Function MessageOf(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Dim strText As String = Nothing
        WhileModal(action, Sub(objBox)
                               ' The box's text is kept in a private field, read here by
                               ' reflection. Setting DialogResult on a modal form closes it and
                               ' makes ShowDialog return that answer, so the action goes on.
                               strText = objBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objBox)
                               objBox.DialogResult = answer
                           End Sub)
        Return strText
    End Function

    Private Shared Function NodeAt(ByVal objNodes As TreeNodeCollection, ByVal aryPath() As String) As TreeNode
        Dim objNode As TreeNode = Nothing
        For Each strText In aryPath
            ' Each path step descends one level by exact text. First throws when no child has that
            ' text, which fails the test.
            objNode = objNodes.Cast(Of TreeNode).First(Function(n) n.Text = strText)
            objNodes = objNode.Nodes
        Next
        Return objNode
    End Function

    ''' <summary>Clicks an item of the statistics tree as the mouse does.</summary>
    Private Sub ClickItem(ByVal ParamArray aryPath() As String)
        Dim objNode As TreeNode = NodeAt(f.tvItem1.Nodes, aryPath)
        ' Invoking the protected OnNodeMouseClick raises NodeMouseClick as a real left click
        ' would: one click, at 0,0.
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.tvItem1, {New TreeNodeMouseClickEventArgs(objNode, MouseButtons.Left, 1, 0, 0)})
    End Sub

    Private Function DimensionNode(ByVal ParamArray aryPath() As String) As TreeNode
        Return NodeAt(f.tvDimension.Nodes, aryPath)
    End Function

    Private Function Texts(ByVal objNodes As TreeNodeCollection) As String()
        Return objNodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private ReadOnly Property Selected As String()
        Get
            Return f.lstSelected.Items.Cast(Of String).ToArray()
        End Get
    End Property

    <Fact>
    Public Sub J3_PeriodChangeMovesBeginAndEnd()
        ' Each switch converts from the period shown just before it, not from the first pick. So
        ' 112/05 becomes 112Q2, and going back to months gives 112/06, the last month of that
        ' quarter.
        f.cboDateBeg.SelectedValue = "11205"
        f.cboPeriod.SelectedValue = "Q"
        Assert.Equal({"112Q2", "114Q4"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
        f.cboPeriod.SelectedValue = "M"
        Assert.Equal({"112/06", "114/12"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
        f.cboPeriod.SelectedValue = "Y"
        Assert.Equal({"112", "114"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
        f.cboPeriod.SelectedValue = "YM"
        Assert.Equal({"112/01", "114/01"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
    End Sub

    <Fact>
    Public Sub J4_CalendarChangeMovesBetweenRepublicAndWesternYears()
        f.cboDateBeg.SelectedValue = "11205"
        ' Western years are Republic years plus 1911: 112 becomes 2023 and 114 becomes 2025.
        f.cboDateKind.SelectedValue = "0"
        Assert.Equal({"2023/05", "2025/12"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
        f.cboDateKind.SelectedValue = "1"
        Assert.Equal({"112/05", "114/12"}, {f.cboDateBeg.Text, f.cboDateEnd.Text})
    End Sub

    <Fact>
    Public Sub DateValueKeepsTheYearOfTheCalendarShown()
        f.cboDateBeg.SelectedValue = "11205"
        ' The form's default property gives the date code for the calendar shown. The same pick
        ' reads 11205, then 202305, 2023Q2 and 2023, and under JN it starts from January: 11201.
        Assert.Equal("11205", f(f.cboDateBeg))
        f.cboDateKind.SelectedValue = "0"
        Assert.Equal("202305", f(f.cboDateBeg))
        f.cboPeriod.SelectedValue = "Q"
        Assert.Equal("2023Q2", f(f.cboDateBeg))
        f.cboPeriod.SelectedValue = "Y"
        Assert.Equal("2023", f(f.cboDateBeg))
        f.cboDateKind.SelectedValue = "1"
        Assert.Equal("112", f(f.cboDateBeg))
        f.cboPeriod.SelectedValue = "JN"
        Assert.Equal("11201", f(f.cboDateBeg))
    End Sub

    <Fact>
    Public Sub J5_PickingAnItem()
        ClickItem("工業生產", "工業生產指數")
        ' A second click on the same item adds no second entry. An item without dimensions leaves
        ' the dimension tree empty.
        ClickItem("工業生產", "工業生產指數")
        Assert.Equal({"工業生產指數"}, Selected)
        Assert.Empty(f.tvDimension.Nodes)

        ClickItem("工業生產", "製造業產值")
        ' A 全選 node heads each level that has several siblings.
        Assert.Equal({"全選", "(C)製造業", "(D)電力及燃氣供應業"}, Texts(f.tvDimension.Nodes))
        Assert.Equal({"全選", "(C08)食品製造業", "(C13)紡織業"}, Texts(DimensionNode("(C)製造業").Nodes))

        ClickItem("貿易及商業", "外銷訂單", "貨品")
        Assert.Equal({"全選", "電子產品", "資訊通信產品"}, Texts(f.tvDimension.Nodes))

        ClickItem("貿易及商業", "零售業營業額")
        Assert.Equal({"全選", "(1111)綠茶", "(1112)紅茶"}, Texts(DimensionNode("(1)食品", "(11)飲料", "(111)茶類").Nodes))
        ' 柳橙汁 is alone at its level, so no 全選 is added there.
        Assert.Equal({"(1121)柳橙汁"}, Texts(DimensionNode("(1)食品", "(11)飲料", "(112)果汁").Nodes))
        ' A category without items does nothing.
        ClickItem("金融")
        Assert.Equal({"工業生產指數"}, Selected)
    End Sub

    <Fact>
    Public Sub J6_CheckingDimensionsAndSelectAll()
        ClickItem("工業生產", "製造業產值")
        DimensionNode("(C)製造業", "(C08)食品製造業").Checked = True
        DimensionNode("(C)製造業", "(C08)食品製造業").Checked = False
        ' Check, uncheck and check again leaves exactly one entry: unchecking removes it and
        ' checking never adds a duplicate.
        DimensionNode("(C)製造業", "(C08)食品製造業").Checked = True
        Assert.Equal({"製造業產值：食品製造業"}, Selected)
        Assert.False(DimensionNode("(C)製造業", "全選").Checked)
        DimensionNode("(C)製造業", "(C13)紡織業").Checked = True
        ' A level's 全選 becomes checked only once all its siblings are checked: C08 alone leaves it
        ' clear, and adding C13 sets it.
        Assert.True(DimensionNode("(C)製造業", "全選").Checked)
        Assert.Equal({"製造業產值：食品製造業", "製造業產值：紡織業"}, Selected)

        DimensionNode("全選").Checked = True
        Assert.True(DimensionNode("(D)電力及燃氣供應業").Checked)
        ' The top 全選 also checks the parent nodes themselves. Their entries come after the ones
        ' already in the list, in the order they were checked.
        Assert.Equal({"製造業產值：食品製造業", "製造業產值：紡織業", "製造業產值：製造業", "製造業產值：電力及燃氣供應業"}, Selected)
        DimensionNode("全選").Checked = False
        Assert.False(DimensionNode("(C)製造業").Checked)

        ' A node alone at its level has no 全選 beside it, and stays unchecked when unchecked.
        ClickItem("貿易及商業", "零售業營業額")
        Dim objLone As TreeNode = DimensionNode("(1)食品", "(11)飲料", "(112)果汁", "(1121)柳橙汁")
        objLone.Checked = True
        objLone.Checked = False
        Assert.False(objLone.Checked)
    End Sub

    <Fact>
    Public Sub J7_EditingTheSelectedList()
        ClickItem("工業生產", "製造業產值")
        DimensionNode("全選").Checked = True
        ' Items picked from the item tree go after the dimension entries.
        ClickItem("工業生產", "工業生產指數")
        Dim aryStart As String() = {"製造業產值：製造業", "製造業產值：電力及燃氣供應業", "工業生產指數"}
        Assert.Equal(aryStart, Selected)
        f.lstSelected.SetSelected(1, True)
        f.lstSelected.SetSelected(2, True)
        ' Rows 1 and 2 move up together, giving [1, 2, 0]. The selection follows them, so Down
        ' undoes the move and Remove deletes both moved rows, leaving 製造業.
        f.btnUp.PerformClick()
        Assert.Equal({"製造業產值：電力及燃氣供應業", "工業生產指數", "製造業產值：製造業"}, Selected)
        f.btnDown.PerformClick()
        Assert.Equal(aryStart, Selected)
        f.btnRemove.PerformClick()
        Assert.Equal({"製造業產值：製造業"}, Selected)
        ' The values stay in step with the list: the export has the one entry left.
        f.btnExport.PerformClick()
        Assert.Equal("製造業產值 製造業 (百萬元)", Excel.ActiveSheet.Cells(1, 2).Value)
        Assert.Null(Excel.ActiveSheet.Cells(1, 3).Value)

        ' Cancel keeps the list. OK clears both the list and the dimension tree.
        Assert.Equal("是否清除條件？", MessageOf(Sub() f.btnClear.PerformClick(), DialogResult.Cancel))
        Assert.Single(Selected)
        Assert.Equal("是否清除條件？", MessageOf(Sub() f.btnClear.PerformClick()))
        Assert.Empty(Selected)
        Assert.Empty(f.tvDimension.Nodes)
        Assert.Equal("查詢清單不可為空白！", MessageOf(Sub() f.btnExport.PerformClick()))
    End Sub

    <Fact>
    Public Sub J8_PreviewShowsADateColumnAndOneFormattedColumnPerEntry()
        ClickItem("工業生產", "工業生產指數")
        ClickItem("貿易及商業", "零售業營業額")
        DimensionNode("(1)食品", "(11)飲料", "(112)果汁", "(1121)柳橙汁").Checked = True
        f.cboDateBeg.SelectedValue = "11205"
        f.cboDateEnd.SelectedValue = "11208"
        Dim lstHeaders As List(Of String) = Nothing, lstRows As New List(Of String)
        ' The preview is modal, so its grid has to be read inside onModal before it is closed.
        WhileModal(Sub() f.btnPreview.PerformClick(),
                   Sub(objPreview)
                       Dim grd As DataGridView = CType(objPreview, frmPreview).grdPreview
                       ' Hidden grid columns are left out of both the captions and the rows.
                       lstHeaders = grd.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToList()
                       For Each objRow As DataGridViewRow In grd.Rows
                           lstRows.Add(String.Join("|", objRow.Cells.Cast(Of DataGridViewCell).Where(Function(c) c.OwningColumn.Visible).Select(Function(c) c.FormattedValue)))
                       Next
                       CType(objPreview, frmPreview).btnClose.PerformClick()
                   End Sub)
        Assert.Equal({"日期", "工業生產指數  (指數)", "零售業營業額 柳橙汁 (百萬元)"}, lstHeaders)
        ' "-" marks dates where 柳橙汁 has no figure. The index shows two decimals and the other
        ' column none.
        Assert.Equal({"11205|113.85|-", "11206|114.12|-", "11207|112.21|298", "11208|108.99|306"}, lstRows)
        Assert.Empty(Application.OpenForms.OfType(Of frmPreview))

        f.cboDateBeg.SelectedValue = "11209"
        ' A begin date after the end date is rejected before the preview opens.
        Assert.Equal("起始日期不可大於終止日期！", MessageOf(Sub() f.btnPreview.PerformClick()))
    End Sub

    <Fact>
    Public Sub WesternExportShowsTheWesternRangeWithItsFigures()
        ClickItem("工業生產", "工業生產指數")
        f.cboDateKind.SelectedValue = "0"
        f.cboDateBeg.SelectedValue = "202401"
        f.cboDateEnd.SelectedValue = "202402"
        f.btnExport.PerformClick()
        Assert.Equal({"202401", "202402"}, ExportTests.Column(Excel.ActiveSheet, 1))
        Assert.Equal(New Object() {115.72D, 117.38D}, ExportTests.Column(Excel.ActiveSheet, 2))
        ' The stored query keeps the western calendar flag 0 and the western dates.
        Assert.Equal("#GMWebSearch:M:0:202401:202402", Excel.ActiveSheet.Cells(1, 1).Comment.Text())
    End Sub

    <Fact>
    Public Sub CheckBegEndDateRejectsTextsOutOfFormat()
        ClickItem("工業生產", "工業生產指數")
        ' Typed text must match the shown format. "11205" lacks the slash, "112-06" has the wrong
        ' separator, "112/2" is no quarter and "11A" is no year.
        f.cboDateBeg.Text = "11205"
        Assert.Equal("起始日期格式錯誤！", MessageOf(Sub() f.btnPreview.PerformClick()))
        f.cboDateBeg.Text = "112/05"
        f.cboDateEnd.Text = "112-06"
        Assert.Equal("終止日期格式錯誤！", MessageOf(Sub() f.btnPreview.PerformClick()))
        f.cboPeriod.SelectedValue = "Q"
        f.cboDateBeg.Text = "112/2"
        Assert.Equal("起始日期格式錯誤！", MessageOf(Sub() f.btnExport.PerformClick()))
        f.cboPeriod.SelectedValue = "Y"
        f.cboDateBeg.Text = "11A"
        Assert.Equal("起始日期格式錯誤！", MessageOf(Sub() f.btnExport.PerformClick()))
    End Sub
End Class
