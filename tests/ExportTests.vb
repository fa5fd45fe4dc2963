Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Checks the export of a query to a worksheet and the web service's blocking and asynchronous
''' calls. All tests share the one Excel instance from AddInHost, so sheets pile up from test to
''' test and each test reads the sheet its own export left active. Export puts a new query in place
''' and runs the export. Column then reads the results back one column at a time, starting below the
''' header row.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' Items are colon-separated fields, and Export takes field 3 as the list text: "工業生產指數" here
    ''' and "製造業產值" for ITEM_FOOD. Field 1 shows up in the caption: it is empty here, giving the two
    ''' spaces in "工業生產指數  (指數)", and "食品製造業" for ITEM_FOOD.
    ''' </summary>
    Public Const ITEM_INDEX As String = "::I01:工業生產指數:1:0"
    Public Const ITEM_FOOD As String = "INDC08:食品製造業:I02:製造業產值:2:1"

    ''' <summary>Sets the query as the form does, exports it and returns the sheet it went to.</summary>
    Public Shared Function Export(ByVal strPeriod As String, ByVal blnRepublic As Boolean, ByVal strBeg As String, ByVal strEnd As String, ByVal blnNewSheet As Boolean, ByRef strMessage As String, ByVal ParamArray aryItems() As String) As Worksheet
        ' A whole new condition replaces the old one, so nothing carries over from an earlier
        ' export. An item with fewer than four fields throws on Split(":"c)(3). No items gives an
        ' empty list, which the failed-query test relies on.
        Condition = New QueryCondition With {.m_strPeriod = strPeriod, .m_blnRepublic = blnRepublic, .m_strDateBeg = strBeg, .m_strDateEnd = strEnd,
            .m_objList = aryItems.Select(Function(s) New ListBoxValue With {.m_strValue = s, .m_strText = s.Split(":"c)(3)}).ToList()}
        ' A False result fails the calling test at once. Any message comes back through the ByRef
        ' strMessage.
        Assert.True(InsertDataToExcel(strMessage, blnNewSheet))
        Return Excel.ActiveSheet
    End Function

    Public Shared Function Column(ByVal objSheet As Worksheet, ByVal intColumn As Integer) As List(Of Object)
        Dim lst As New List(Of Object)
        Dim intRow As Integer = 2
        ' Rows are read until the first empty date cell, so a gap in column 1 ends the list. Row 1
        ' holds the captions and is skipped. Empty cells in the asked column come back as Nothing.
        Do While objSheet.Cells(intRow, 1).Value IsNot Nothing
            lst.Add(objSheet.Cells(intRow, intColumn).Value)
            intRow += 1
        Loop
        Return lst
    End Function

    <Fact>
    Public Sub J9_ExportWritesDatesCaptionsFormatsFiguresAndTheStoredQuery()
        Dim strMessage As String = ""
        ' Counting the sheets first lets the test show that blnNewSheet adds exactly one sheet.
        Dim intSheets As Integer = Excel.Worksheets.Count
        Dim objSheet As Worksheet = Export("M", True, "11301", "11303", True, strMessage, ITEM_INDEX, ITEM_FOOD)
        Assert.Equal("", strMessage)
        Assert.Equal(intSheets + 1, Excel.Worksheets.Count)
        Assert.Equal("日期", objSheet.Cells(1, 1).Value)
        ' The note on A1 stores the query as period, calendar flag (1 for Republic years, 0 in the
        ' western export), begin and end. The edit and refresh buttons read it back.
        Assert.Equal("#GMWebSearch:M:1:11301:11303", objSheet.Cells(1, 1).Comment.Text())
        Assert.Equal({"11301", "11302", "11303"}, Column(objSheet, 1))
        Assert.Equal("工業生產指數  (指數)", objSheet.Cells(1, 2).Value)
        Assert.Equal(ITEM_INDEX, objSheet.Cells(1, 2).Comment.Text())
        Assert.Equal("製造業產值 食品製造業 (百萬元)", objSheet.Cells(1, 3).Value)
        Assert.Equal(ITEM_FOOD, objSheet.Cells(1, 3).Comment.Text())
        ' Object arrays are compared with Equals, so the cells must hold Decimals: a Double 115.72
        ' would not match 115.72D.
        Assert.Equal(New Object() {115.72D, 117.38D, 118.87D}, Column(objSheet, 2))
        Assert.Equal(New Object() {59404D, 62156D, 63418D}, Column(objSheet, 3))
        Assert.Equal("#,##0.00", objSheet.Cells(2, 2).NumberFormatLocal)
        Assert.Equal("#,##0", objSheet.Cells(2, 3).NumberFormatLocal)
        Assert.Equal(XlHAlign.xlHAlignRight, objSheet.Cells(4, 3).HorizontalAlignment)
        ' The date column is formatted as text, which is why Column returns "11301" as a string
        ' rather than a number.
        Assert.Equal("@", objSheet.Cells(2, 1).NumberFormatLocal)
    End Sub

    <Fact>
    Public Sub EveryPeriodGivesTheRowsBuildDateLists()
        Dim strMessage As String = ""
        Assert.Equal({"111", "112", "113"}, Column(Export("Y", True, "111", "113", True, strMessage, ITEM_INDEX), 1))
        ' A year row only for whole years: the last year ends in February.
        Assert.Equal({"112", "11211", "11212", "11301", "11302"}, Column(Export("YM", True, "11211", "11302", True, strMessage, ITEM_INDEX), 1))
        ' The year row comes ahead of its quarters even when the range starts mid-year: 112 from
        ' Q3 gives 112, 112Q3, 112Q4, then 113 and its four quarters, eight rows in all.
        Assert.Equal({"112", "112Q3", "112Q4", "113", "113Q1", "113Q2", "113Q3", "113Q4"}, Column(Export("YQ", True, "112Q3", "113Q4", True, strMessage, ITEM_INDEX), 1))
        Assert.Equal({"112Q4", "113Q1"}, Column(Export("Q", True, "112Q4", "113Q1", True, strMessage, ITEM_INDEX), 1))
        ' EM gives one row per month, the same as M.
        Assert.Equal({"11212", "11301"}, Column(Export("EM", True, "11212", "11301", True, strMessage, ITEM_INDEX), 1))
        ' JN adds up from January: 113/01, 113/01 + 113/02.
        Dim objSheet As Worksheet = Export("JN", True, "11301", "11302", True, strMessage, ITEM_INDEX)
        Assert.Equal(New Object() {115.72D, 115.72D + 117.38D}, Column(objSheet, 2))
        ' A quarter and a year are sums of their months.
        objSheet = Export("YQ", True, "113Q1", "113Q1", True, strMessage, ITEM_INDEX)
        Assert.Equal({"113Q1"}, Column(objSheet, 1))
        Assert.Equal(New Object() {115.72D + 117.38D + 118.87D}, Column(objSheet, 2))
        Assert.Equal(1332.87D, Export("Y", True, "112", "112", True, strMessage, ITEM_INDEX).Cells(2, 2).Value)
        ' strMessage is shared by all seven exports and is checked only once, after the last one.
        Assert.Equal("", strMessage)
    End Sub

    <Fact>
    Public Sub AFailedQueryLeavesTheSheetAndGivesItsMessage()
        Dim strMessage As String = ""
        ' The export below writes with blnNewSheet False into this fresh sheet, which must still
        ' be empty when it fails.
        Excel.Worksheets.Add()
        Dim objSheet As Worksheet = Export("M", True, "11301", "11302", False, strMessage)
        Assert.Equal("查詢清單不可為空白！", strMessage)
        ' Month 13 is out of range, so the date check rejects the query before anything is
        ' written.
        objSheet = Export("M", True, "11313", "11302", False, strMessage, ITEM_INDEX)
        Assert.Equal("日期格式錯誤！", strMessage)
        Assert.Null(objSheet.Cells(1, 1).Value)
        Assert.Equal(0, objSheet.Comments.Count)
    End Sub

    <Fact>
    Public Sub J11_AsyncCallHandsBackTheBlockingCallsResult()
        Dim objService As New GMExcelAddIn.GMWebService.GmWebSearch()
        Dim aryList As String() = {ITEM_FOOD}
        Dim strMessage As String = ""
        Dim dtBlocking As DataTable = objService.QueryData1(aryList, "Q", "V", True, "112Q1", "112Q4", strMessage, ":")
        Dim objArgs As GMExcelAddIn.GMWebService.QueryData1CompletedEventArgs = Nothing
        Dim objDone As New Threading.ManualResetEvent(False)
        ' The handler is attached before the call starts, so the completion cannot be missed.
        AddHandler objService.QueryData1Completed, Sub(sender, e)
                                                       objArgs = e
                                                       objDone.Set()
                                                   End Sub
        objService.QueryData1Async(aryList, "Q", "V", True, "112Q1", "112Q4", "", ":")
        ' The 30-second limit makes a lost completion fail the test instead of hanging it.
        Assert.True(objDone.WaitOne(30000))
        Assert.Equal(4, dtBlocking.Rows.Count)
        ' Rows are compared as "date=value" strings in order, so the async result must match the
        ' blocking one row for row.
        Assert.Equal(dtBlocking.Rows.Cast(Of DataRow).Select(Function(r) r("date") & "=" & r("value")), objArgs.Result.Rows.Cast(Of DataRow).Select(Function(r) r("date") & "=" & r("value")))
        Assert.Equal("", objArgs.strMessage)
    End Sub
End Class
