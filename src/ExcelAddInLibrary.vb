' Pulls time-series values through the GmWebSearch client into an Excel sheet or a preview grid,
' and can rebuild and rerun a query from the cell comments it left on an earlier sheet.
' CheckAndQuery copies the item keys from Condition into m_aryValue. ReadValue then gets the rows
' from QueryData and the period labels from BuildDate, and fills a date-by-item array that
' InsertDataToExcel writes under the header row. Condition, m_aryValue, g_objVSTOSheet and the
' ExcelBeg/End properties are module-wide state shared by these steps, so Condition must be set,
' by a form or by LoadComment, before CheckAndQuery runs. RefreshData reruns a sheet's saved query
' by calling LoadComment and then InsertDataToExcel.
Imports Microsoft.Office.Tools.Excel

Module ExcelAddInLibrary

    ''' <summary>
    ''' Shared service client: QueryData fetches its rows through it, and ReadValue passes values
    ''' through its addQuot before putting them into DataView row filters.
    ''' </summary>
    Public g_gmserv As New GMExcelAddIn.GMWebService.GmWebSearch
    ''' <summary>
    ''' Sheet that ReadValue formats and InsertDataToExcel fills; LoadComment and InsertDataToExcel
    ''' set it through GetActiveSheet before it is used.
    ''' </summary>
    Public g_objVSTOSheet As Microsoft.Office.Tools.Excel.Worksheet

    ''' <summary>
    ''' Period codes compared with QueryCondition.m_strPeriod; BuildDate adds year labels for any
    ''' code containing "Y" and quarter or month labels for every code other than PERIOD_YEAR.
    ''' </summary>
    Public PERIOD_MONTH As String = "M"
    Public PERIOD_QUARTER As String = "Q"
    Public PERIOD_YEAR As String = "Y"
    Public PERIOD_MONTH_YEAR As String = "YM"
    Public PERIOD_QUARTER_YEAR As String = "YQ"
    Public PERIOD_JAN_TO_MONTH As String = "JN"
    Public PERIOD_MONTH_BY_YEAR As String = "EM"

    Public Const DATE_STR As String = "日期"

    ''' <summary>
    ''' Number of dimension_code_N columns in the query result; DimensionSQL repeats its template
    ''' for N from 1 up to this value.
    ''' </summary>
    Public Const DIMENSION_COUNT As Integer = 5

    ''' <summary>
    ''' The date header cell carries a comment shaped like #GMWebSearch:period:1 or 0:begin:end, and
    ''' each item header carries its item key; LoadComment splits both on COMMENT_SPLIT_SYM, so no
    ''' stored field can hold a colon of its own.
    ''' </summary>
    Public Const COMMENT_MAIN_SYM As String = "#GMWebSearch"
    Public Const COMMENT_SPLIT_SYM As String = ":"

    Public Const DATE_KIND_西元 As Integer = 0
    Public Const DATE_KIND_民國 As Integer = 1
    ''' <summary>
    ''' Field positions inside an item key after splitting on ":"; since No is index 5, a usable key
    ''' needs at least six fields.
    ''' </summary>
    Public Enum DimenValue
        Code
        Name
        ItemCode
        ItemName
        FieldGroupId
        No
    End Enum
    ''' <summary>
    ''' Field positions in the main #GMWebSearch comment after splitting on ":"; index 0 holds the
    ''' marker itself.
    ''' </summary>
    Public Enum CommentValue
        First
        Period
        RepublicDate
        DateBegin
        DateEnd
    End Enum
    ''' <summary>
    ''' Saved query: the chosen items, the period code, whether years are three digits
    ''' (m_blnRepublic), and begin and end strings made of the year followed by a quarter or month
    ''' part, such as "2022Q3" or "11201".
    ''' </summary>
    <Serializable()> Public Structure QueryCondition
        Dim m_objList As List(Of ListBoxValue)
        Dim m_strPeriod As String
        Dim m_blnRepublic As Boolean
        Dim m_strDateBeg As String
        Dim m_strDateEnd As String
    End Structure
    ''' <summary>
    ''' m_strValue holds the whole colon-separated item key, and m_strText holds "ItemName:Name" for
    ''' display.
    ''' </summary>
    <Serializable()> Public Structure ListBoxValue
        Dim m_strText As String
        Dim m_strValue As String
    End Structure
    ''' <summary>
    ''' Sheet bounds of the last output ReadValue laid out: the header row is at ExcelBegRow with
    ''' one data row per date label below it, and the date column is at ExcelBegCol with one column
    ''' per item after it.
    ''' </summary>
    Public Property ExcelBegRow As Integer
    Public Property ExcelBegCol As Integer
    Public Property ExcelEndRow As Integer
    Public Property ExcelEndCol As Integer
    Public Property LoadFromComment As Boolean
    Public Property EditComment As Boolean
    Public Property Condition As QueryCondition

    ''' <summary>
    ''' Item keys for the current query, filled by CheckAndQuery from Condition and read by
    ''' ReadValue and QueryData.
    ''' </summary>
    Dim m_aryValue() As String
    Dim m_blnLoadFromComment As Boolean

    ''' <summary>
    ''' Adding a worksheet makes the new sheet active, so the second ActiveSheet read returns it;
    ''' the interop sheet is then wrapped as a VSTO host object, and Nothing comes back when no
    ''' sheet is active.
    ''' </summary>
    Private Function GetActiveSheet(ByVal blnNewSheet As Boolean) As Microsoft.Office.Tools.Excel.Worksheet
        Dim objSheet As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisAddIn.Application.ActiveSheet
        GetActiveSheet = Nothing
        If blnNewSheet Then
            Globals.ThisAddIn.Application.Worksheets.Add()
        End If
        objSheet = Globals.ThisAddIn.Application.ActiveSheet
        If objSheet IsNot Nothing Then
            Return Globals.Factory.GetVstoObject(objSheet)
        End If
    End Function
    ''' <summary>
    ''' Appends one new row to dt for each first-index value of the array; dt must already have at
    ''' least as many columns as the array's second dimension.
    ''' </summary>
    Public Function SetArrayToDT(ByVal dt As DataTable, ByVal aryValue(,) As Object) As DataTable
        Dim intRow, intCol As Integer
        Dim rowArr As DataRow
        For intRow = 0 To UBound(aryValue, 1)
            rowArr = dt.NewRow
            For intCol = 0 To UBound(aryValue, 2)
                rowArr(intCol) = aryValue(intRow, intCol)
            Next
            dt.Rows.Add(rowArr)
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Value column first and display column second, the order in which setListItem reads them.
    ''' </summary>
    Public Function InitNewDatatable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Item_Value", GetType(String))
        dt.Columns.Add("Item_Display", GetType(String))
        dt.TableName = "tmp"
        Return dt
    End Function
    ''' <summary>
    ''' objList is late-bound, so any list control with ValueMember, DisplayMember, DataSource,
    ''' Items and SelectedIndex works; column 0 becomes the value member and column 1 the display
    ''' member, falling back to column 0 for a one-column table.
    ''' </summary>
    Private Function setListItem(ByVal objList As Object, ByVal dt As DataTable, ByVal blnAddBlank As Boolean, ByVal blnBlankLast As Boolean, ByVal strBlankText As String, ByVal blnSelectFirst As Boolean) As Boolean
        ''設定 combobox 的 datasource 與選項:
        '1.value member 
        '2.display member
        '3.顯示空白
        If IsNothing(dt) Then Return False
        Dim rowBlank As DataRow
        With objList
            .ValueMember = dt.Columns(0).ColumnName
            If dt.Columns.Count > 1 Then
                .DisplayMember = dt.Columns(1).ColumnName
            Else
                .DisplayMember = dt.Columns(0).ColumnName
            End If
            ' The blank row is added to the caller's own table, with 0 as its key for integer key
            ' columns and an empty string otherwise, so the key always matches the column type.
            If blnAddBlank Then
                rowBlank = dt.NewRow
                If dt.Columns(0).DataType Is GetType(Int16) Or dt.Columns(0).DataType Is GetType(Int32) Or dt.Columns(0).DataType Is GetType(Int64) Then
                    rowBlank(0) = 0
                Else
                    rowBlank(0) = ""
                End If
                If dt.Columns.Count > 1 Then
                    rowBlank(1) = strBlankText
                End If
                If blnBlankLast Then
                    dt.Rows.Add(rowBlank)
                Else
                    dt.Rows.InsertAt(rowBlank, 0)
                End If
            End If
            .DataSource = dt
        End With
        If blnSelectFirst And objList.Items.Count > 0 Then
            objList.SelectedIndex = 0
        End If
        Return True
    End Function
    ''' <summary>
    ''' ComboBox overload that always selects the first item after binding.
    ''' </summary>
    Public Function setListItem(ByVal objList As ComboBox, ByVal dt As DataTable, Optional ByVal blnAddBlank As Boolean = False, Optional ByVal blnBlankLast As Boolean = False, Optional ByVal strBlankText As String = "") As Boolean
        Return setListItem(CObj(objList), dt, blnAddBlank, blnBlankLast, strBlankText, True)
    End Function

    ''' <summary>
    ''' Repeats the template once per dimension, replacing "@" with the number and joining the
    ''' copies with the separator; "dimension_code_@" with "," gives
    ''' dimension_code_1,dimension_code_2,dimension_code_3,dimension_code_4,dimension_code_5.
    ''' </summary>
    Public Function DimensionSQL(ByVal strDimensionSQL As String, Optional ByVal strSeparation As String = "") As String
        DimensionSQL = ""
        Dim intCount As Integer = 1
        Do
            If intCount > 1 Then
                DimensionSQL &= strSeparation
            End If
            DimensionSQL &= strDimensionSQL.Replace("@", intCount)
            intCount += 1
        Loop While intCount <= DIMENSION_COUNT
    End Function

    ''' <summary>
    ''' The column is added to the grid before its properties are set; when the grid is bound to a
    ''' DataTable whose same-named string column has a MaxLength, input in the column is capped to
    ''' that length.
    ''' </summary>
    Public Function AddColumn(ByVal grd As DataGridView, ByVal strField As String, ByVal strHeadText As String, ByVal intWidth As Integer, Optional ByVal strFormat As String = "", Optional ByVal objAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet, Optional ByVal objSortMode As DataGridViewColumnSortMode = DataGridViewColumnSortMode.Automatic) As DataGridViewColumn
        Dim objCol As New DataGridViewTextBoxColumn
        grd.Columns.Add(objCol)
        SetColumnDefaultValue(objCol, strField, strHeadText, intWidth)
        With objCol.DefaultCellStyle
            .Alignment = objAlignment
            .Format = strFormat
        End With
        With objCol
            .SortMode = objSortMode
            If grd.DataSource IsNot Nothing AndAlso TypeOf grd.DataSource Is DataTable Then
                Dim dt As DataTable = grd.DataSource
                Dim intField As Integer = dt.Columns.IndexOf(strField)
                If intField >= 0 Then
                    Dim dc As DataColumn = dt.Columns(intField)
                    If dc.DataType Is GetType(String) AndAlso dc.MaxLength > 0 Then
                        .MaxInputLength = dc.MaxLength
                    End If
                End If
            End If

        End With
        Return objCol
    End Function
    ''' <summary>
    ''' Name and DataPropertyName both take the field name, and FillWeight mirrors the width so
    ''' fill-mode columns keep the same proportions.
    ''' </summary>
    Private Sub SetColumnDefaultValue(ByVal objCol As DataGridViewColumn, ByVal strField As String, ByVal strHeadText As String, ByVal intWidth As Integer)
        With objCol
            .Name = strField
            .HeaderText = strHeadText
            .DataPropertyName = strField
            .Width = intWidth
            .FillWeight = intWidth
        End With
    End Sub
    ''' <summary>
    ''' intColIndex is an offset from ExcelBegCol; the data cells below the header get the number
    ''' format and right alignment, and the header cell gets the text plus a comment holding the
    ''' item key for LoadComment.
    ''' </summary>
    Private Sub FormatExcelColumn(ByVal objSheet As Microsoft.Office.Tools.Excel.Worksheet, ByVal intColIndex As Integer, ByVal strFormat As String, ByVal strHeaderText As String, ByVal strComment As String)
        With objSheet
            With .Range(.Cells(ExcelBegRow + 1, ExcelBegCol + intColIndex), .Cells(ExcelEndRow, ExcelBegCol + intColIndex))
                .NumberFormatLocal = strFormat
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            End With
            With .Range(.Cells(ExcelBegRow, ExcelBegCol + intColIndex), .Cells(ExcelBegRow, ExcelBegCol + intColIndex))
                .Value = strHeaderText
                .AddComment(strComment)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Builds an array with one row per date label from BuildDate, the label in column 0 and one
    ''' column per key in m_aryValue. With blnExcel it also writes headers, formats and comments to
    ''' g_objVSTOSheet; otherwise it adds matching columns to grdPreview. Returns Nothing when
    ''' neither target is given or the query fails.
    ''' </summary>
    Public Function ReadValue(ByVal blnExcel As Boolean, ByRef strMessage As String, Optional ByVal grdPreview As DataGridView = Nothing) As Object(,)
        If Not blnExcel And IsNothing(grdPreview) Then Return Nothing

        Dim strKeys() As String
        Dim dt As DataTable = QueryData(strMessage)
        If IsNothing(dt) Then
            Return Nothing
        End If
        Dim aryDate As List(Of String) = BuildDate()
        Dim dvGrid As DataView
        dvGrid = New DataView(dt)
        ' Sorting on date lets Find locate a period's row inside whatever item and dimension
        ' filter is applied further down.
        dvGrid.Sort = "date"
        Dim aryValue(aryDate.Count - 1, UBound(m_aryValue, 1) + 1) As Object
        Dim intRow As Integer
        Dim intExcelCol As Integer
        Dim intPos As Integer
        Dim intFind As Integer
        Dim strItemCode As String
        Dim strDimenCode As String
        Dim strDate As String
        Dim strHeaderText As String
        Dim strComment As String
        Dim strFind As String
        Dim strFormat As String
        Dim intDimenNo As Integer
        For intRow = 0 To aryDate.Count - 1
            aryValue(intRow, 0) = aryDate(intRow)
        Next
        If blnExcel Then
            ' Selecting A1 first pins the output so that it starts at row 1, column 1.
            g_objVSTOSheet.Cells(1, 1).Select()
            ExcelBegRow = g_objVSTOSheet.Application.ActiveCell.Row
            ExcelBegCol = g_objVSTOSheet.Application.ActiveCell.Column
            ' Example: 10 date labels and 3 items give header row 1, data rows 2 to 11, and
            ' columns 1 to 4.
            ExcelEndRow = ExcelBegRow + aryDate.Count
            ExcelEndCol = ExcelBegCol + UBound(m_aryValue, 1) + 1
            With g_objVSTOSheet
                '格式化欄位
                .Range(.Cells(ExcelBegRow, ExcelBegCol), .Cells(ExcelEndRow, ExcelBegCol)).NumberFormatLocal = "@"
                .Range(.Cells(ExcelBegRow, ExcelBegCol), .Cells(ExcelBegRow, ExcelEndCol)).NumberFormatLocal = "@"
                ' Old comments in the whole output area are removed first, so that LoadComment
                ' later reads only this run's keys.
                For intRow = ExcelBegRow To ExcelEndRow
                    For intExcelCol = ExcelBegCol To ExcelEndCol
                        If .Cells(intRow, intExcelCol).Comment IsNot Nothing Then .Cells(intRow, intExcelCol).Comment.Delete()
                    Next
                Next

                With Condition
                    ' Example: period YM with four-digit years from 202201 to 202306 gives
                    ' "#GMWebSearch:YM:0:202201:202306".
                    strComment = COMMENT_MAIN_SYM & COMMENT_SPLIT_SYM & .m_strPeriod & COMMENT_SPLIT_SYM & IIf(.m_blnRepublic, 1, 0) & COMMENT_SPLIT_SYM & .m_strDateBeg & COMMENT_SPLIT_SYM & .m_strDateEnd
                End With
                With .Cells(ExcelBegRow, ExcelBegCol)
                    .Value = DATE_STR
                    .AddComment(strComment)
                End With


            End With
        Else
            AddColumn(grdPreview, "date", DATE_STR, 70, , System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft)
        End If

        For intPos = 0 To UBound(m_aryValue, 1)
            strKeys = m_aryValue(intPos).Split(COMMENT_SPLIT_SYM)
            strItemCode = strKeys(DimenValue.ItemCode)
            strDimenCode = strKeys(DimenValue.Code)
            intDimenNo = strKeys(DimenValue.No)
            strFormat = ""
            strFind = "item_code = " & g_gmserv.addQuot(strItemCode)
            ' The key's No field picks which dimension_code_N column must equal its Code; with No
            ' equal to 0, only item_code is filtered.
            If intDimenNo <> 0 Then
                '查詢此欄的第1筆資料：要顯示的數字格式、單位
                strFind &= " and dimension_code_" & intDimenNo.ToString & " = " & g_gmserv.addQuot(strDimenCode)
            End If
            dvGrid.RowFilter = strFind
            strHeaderText = strKeys(DimenValue.ItemName)
            ' The header is ItemName, plus Name when the two differ, plus the unit in parentheses
            ' from the first matching row.
            If strHeaderText <> strKeys(DimenValue.Name) Then
                strHeaderText &= " " & strKeys(DimenValue.Name)
            End If
            ' Number format and unit come from the first row matching this item's filter; when no
            ' row matches, the format stays empty and no unit is added.
            If dvGrid.Count > 0 Then
                strFormat = dvGrid(0)("format")
                If (dvGrid(0)("unit") & "") <> "" Then
                    strHeaderText &= " (" & dvGrid(0)("unit") & ")"
                End If
            End If
            If blnExcel Then
                ' The header comment stores the whole item key so that LoadComment can rebuild the
                ' item list from the sheet.
                strComment = m_aryValue(intPos)
                FormatExcelColumn(g_objVSTOSheet, intPos + 1, strFormat, strHeaderText, strComment)
            Else
                ' Preview columns are named by item code and dimension code, which keeps keys for
                ' different dimensions of one item apart.
                AddColumn(grdPreview, strItemCode & " " & strDimenCode, strHeaderText, 200, strFormat, System.Windows.Forms.DataGridViewContentAlignment.MiddleRight)
            End If
            For intRow = 0 To aryDate.Count - 1
                strDate = aryDate(intRow)
                ' Result dates are matched with three-digit years, so four-digit labels are
                ' converted for the lookup only: "202301" gives 2023 - 1911 = 112, that is
                ' "11201". Column 0 keeps the original label.
                If Not Condition.m_blnRepublic Then
                    strDate = CStr(CInt(Mid(strDate, 1, 4)) - 1911).PadLeft(3, "0") & Mid(strDate, 5)
                End If
                ' Find searches the date sort key within the current RowFilter and returns -1 when
                ' that period has no row, in which case the cell is left as DBNull.
                intFind = dvGrid.Find(strDate)
                If intFind > -1 Then
                    If blnExcel Then
                        ' The sheet gets the raw value so that its number format applies; the
                        ' preview gets text formatted with the same format string.
                        aryValue(intRow, intPos + 1) = dvGrid(intFind)("value")
                    Else
                        aryValue(intRow, intPos + 1) = Format(CDec(dvGrid(intFind)("value")), strFormat)
                    End If
                Else
                    aryValue(intRow, intPos + 1) = DBNull.Value
                End If
            Next
        Next
        Return aryValue
    End Function
    
    ''' <summary>
    ''' Fetches the rows for every key in m_aryValue, for the period and range in Condition, in a
    ''' single service call; a Nothing result becomes a failure carrying the service's message, or a
    ''' default message when none came back.
    ''' </summary>
    Private Function QueryData(ByRef strMessage As String) As DataTable
        strMessage = ""
        With Condition
            Dim dt As DataTable
            dt = g_gmserv.QueryData1(m_aryValue, .m_strPeriod, "V", .m_blnRepublic, .m_strDateBeg, .m_strDateEnd, strMessage, ":")
            If IsNothing(dt) Then
                If strMessage = "" Then
                    strMessage = "讀取資料發生錯誤！"
                End If
                Return Nothing
            End If

            ' Example sort: "item_code, dimension_code_1,...,dimension_code_5, date". ReadValue
            ' builds its own DataView with its own sort, so this order applies only to
            ' dt.DefaultView.
            dt.DefaultView.Sort = "item_code, " + DimensionSQL("dimension_code_@", ",") + ", date"
            Return dt
        End With
    End Function
    ''' <summary>
    ''' Returns the sorted period labels used as output rows: the year is the first three or four
    ''' characters of each range string, and the rest, such as "Q3" or "07", is the quarter or month
    ''' part.
    ''' </summary>
    Private Function BuildDate() As List(Of String)
        Dim aryDate As New List(Of String)
        Dim blnDateYear As Boolean
        Dim intYearBeg, intYearEnd As Integer
        Dim strQuarMonBeg, strQuarMonEnd As String
        With Condition
            strQuarMonBeg = ""
            strQuarMonEnd = ""
            intYearBeg = .m_strDateBeg.Substring(0, IIf(.m_blnRepublic, 3, 4))
            intYearEnd = .m_strDateEnd.Substring(0, IIf(.m_blnRepublic, 3, 4))
            blnDateYear = True
            If .m_strPeriod <> PERIOD_YEAR Then
                strQuarMonBeg = Mid(.m_strDateBeg, IIf(.m_blnRepublic, 4, 5))
                strQuarMonEnd = Mid(.m_strDateEnd, IIf(.m_blnRepublic, 4, 5))
            End If
            ' For YM and YQ, the last year's yearly label is left out unless the range ends at
            ' month 12 or at Q4.
            If .m_strPeriod = PERIOD_MONTH_YEAR Then
                If strQuarMonEnd <> "12" Then
                    blnDateYear = False
                End If
            ElseIf .m_strPeriod = PERIOD_QUARTER_YEAR Then
                If strQuarMonEnd <> "Q4" Then
                    blnDateYear = False
                End If

            End If

            If .m_strPeriod.Contains("Y") Then
                'dateYear
                BuildDateYear(aryDate, intYearBeg, intYearEnd, blnDateYear, .m_blnRepublic)
            End If
            If .m_strPeriod <> PERIOD_YEAR Then
                'dateQuarMonth
                BuildDateQuarMonth(aryDate, intYearBeg, intYearEnd, strQuarMonBeg, strQuarMonEnd)
            End If
        End With

        ' String order puts each year label before its months or quarters, since "2022" is a
        ' prefix of "202201"; YM from 202201 to 202306 gives 2022, 202201 to 202212, then 202301
        ' to 202306, with no 2023 label because the range ends in month 06.
        aryDate.Sort()
        Return aryDate
    End Function
    ''' <summary>
    ''' Adds one label per year from intYearBeg up to intYearEnd, or up to intYearEnd - 1 when
    ''' blnEndYear is False, each padded to three or four digits.
    ''' </summary>
    Private Sub BuildDateYear(ByRef aryDate As List(Of String), ByVal intYearBeg As Integer, ByVal intYearEnd As Integer, ByVal blnEndYear As Boolean, ByVal blnRepublic As Boolean)
        Dim intYear As Integer
        For intYear = intYearBeg To intYearEnd - IIf(blnEndYear, 0, 1)
            aryDate.Add(intYear.ToString.PadLeft(IIf(blnRepublic, 3, 4), "0"))
        Next
    End Sub
    ''' <summary>
    ''' A "Q" in the begin part selects quarters, whose number starts after the Q, while months read
    ''' the whole part. The first year starts at the begin number and the last ends at the end
    ''' number; years in between run 1 to 4 or 1 to 12, and a range inside one year uses only begin
    ''' to end.
    ''' </summary>
    Private Sub BuildDateQuarMonth(ByRef aryDate As List(Of String), ByVal intYearBeg As Integer, ByVal intYearEnd As Integer, ByVal strQuarMonBeg As String, ByVal strQuarMonEnd As String)
        Dim blnQuarter As Boolean = strQuarMonBeg.Contains("Q")
        Const MONTH_IN_YEAR = 12
        Const QUARTER_IN_YEAR = 4

        Dim intQuarMonBeg, intQuarMonEnd As Integer
        Dim intCountBeg As Integer
        Dim intCountForBeg, intCountForEnd, intCount As Integer
        Dim intQuarMonBegCell As Integer
        If blnQuarter Then
            intQuarMonBegCell = 2
        Else
            intQuarMonBegCell = 1
        End If
        intQuarMonBeg = Mid(strQuarMonBeg, intQuarMonBegCell)
        intQuarMonEnd = Mid(strQuarMonEnd, intQuarMonBegCell)
        For intCountBeg = intYearBeg To intYearEnd
            If intCountBeg = intYearBeg Then
                intCountForBeg = intQuarMonBeg
                If intCountBeg = intYearEnd Then
                    intCountForEnd = intQuarMonEnd
                Else
                    intCountForEnd = IIf(blnQuarter, QUARTER_IN_YEAR, MONTH_IN_YEAR)
                End If
            ElseIf intCountBeg = intYearEnd Then
                intCountForBeg = 1
                intCountForEnd = intQuarMonEnd
            Else
                intCountForBeg = 1
                intCountForEnd = IIf(blnQuarter, QUARTER_IN_YEAR, MONTH_IN_YEAR)
            End If
            ' Example: quarters 2022Q3 to 2023Q2 give 2022Q3, 2022Q4, 2023Q1, 2023Q2. Padding the
            ' year to three digits leaves four-digit years unchanged, and months are padded to two
            ' digits.
            For intCount = intCountForBeg To intCountForEnd
                aryDate.Add(intCountBeg.ToString.PadLeft(3, "0") & IIf(blnQuarter, "Q", "") & intCount.ToString.PadLeft(IIf(blnQuarter, 1, 2), "0"))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds Condition from the active sheet's comments and makes that sheet g_objVSTOSheet;
    ''' returns False when the sheet has no comments, and True otherwise, even when no #GMWebSearch
    ''' comment was found.
    ''' </summary>
    Function LoadComment() As Boolean
        '以下，載入註解說明
        Dim strKeys() As String
        Dim blnContinue As Boolean = True
        Dim objCondition As New QueryCondition
        g_objVSTOSheet = GetActiveSheet(False)
        If g_objVSTOSheet.Comments.Count = 0 Then Return False
        Dim lst As New List(Of ListBoxValue)
        Dim objListItem As ListBoxValue
        ' The first #GMWebSearch comment supplies the period and date range. A second one ends the
        ' scan, and every other comment with an item key's fields becomes a query item.
        For Each objCmt As Microsoft.Office.Interop.Excel.Comment In g_objVSTOSheet.Comments
            Dim strText As String = objCmt.Text
            strKeys = strText.Split(COMMENT_SPLIT_SYM)
            If strKeys(CommentValue.First) = COMMENT_MAIN_SYM Then
                If blnContinue Then
                    With objCmt.Parent
                        g_objVSTOSheet.Cells(.Row, .Column).Select()
                    End With
                    objCondition.m_strPeriod = strKeys(CommentValue.Period)
                    ' The stored flag is "1" or "0", which converts to True or False.
                    objCondition.m_blnRepublic = strKeys(CommentValue.RepublicDate)
                    objCondition.m_strDateBeg = strKeys(CommentValue.DateBegin)
                    objCondition.m_strDateEnd = strKeys(CommentValue.DateEnd)
                    blnContinue = False
                Else
                    Exit For
                End If
            ElseIf strKeys.Length > DimenValue.No Then
                objListItem = Nothing
                objListItem.m_strValue = strText
                objListItem.m_strText = strKeys(DimenValue.ItemName) & ":" & strKeys(DimenValue.Name)
                lst.Add(objListItem)
            End If
        Next
        objCondition.m_objList = lst
        Condition = objCondition
        Return True
    End Function
    Sub UpdateWorkSheet(ByVal blnRefresh As Boolean)
    End Sub
    ''' <summary>
    ''' Condition.m_objList must be set, and an empty list fails with a message before any query
    ''' runs; the keys are copied into m_aryValue for ReadValue and QueryData to read, and then
    ''' ReadValue runs.
    ''' </summary>
    Function CheckAndQuery(ByVal blnExcel As Boolean, ByRef strMessage As String, Optional ByVal grdPreview As DataGridView = Nothing) As Object(,)
        Dim intPos As Integer
        With Condition
            If .m_objList.Count = 0 Then
                strMessage = "查詢清單不可為空白！"
                Return Nothing
            End If
            ReDim m_aryValue(.m_objList.Count - 1)
            For intPos = 0 To .m_objList.Count - 1
                m_aryValue(intPos) = .m_objList(intPos).m_strValue
            Next
            Dim aryValue(,) As Object = ReadValue(blnExcel, strMessage, grdPreview)
            If IsNothing(aryValue) Then
                If strMessage = "" Then
                    strMessage = "查詢發生錯誤！"
                End If
                Return Nothing
            End If
            Return aryValue

        End With
    End Function
    ''' <summary>
    ''' Writes a fresh query into the active sheet, or into a newly added one when blnNewSheet is
    ''' True; a failed query still returns True with strMessage set, so callers must check the
    ''' message as well as the result.
    ''' </summary>
    Function InsertDataToExcel(ByRef strMessage As String, ByVal blnNewSheet As Boolean) As Boolean
        g_objVSTOSheet = GetActiveSheet(blnNewSheet)
        If IsNothing(g_objVSTOSheet) Then
            strMessage = "查詢資料發生錯誤！"
            Return False
        End If
        Dim aryValue(,) As Object = CheckAndQuery(True, strMessage)

        If IsNothing(aryValue) Then
            Return True
        End If

        With g_objVSTOSheet
            ' Data starts one row below the header, and the target range spans the date count by
            ' items + 1 columns, matching the shape of the array from ReadValue.
            .Range(.Cells(ExcelBegRow + 1, ExcelBegCol), .Cells(ExcelEndRow, ExcelEndCol)).Value = aryValue
            .Columns.AutoFit()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Reruns the query saved in the active sheet's comments onto that same sheet; returns False,
    ''' without setting strMessage, when the sheet has no comments.
    ''' </summary>
    Public Function RefreshData(ByRef strMessage As String) As Boolean
        LoadFromComment = LoadComment()
        If Not LoadFromComment Then Return False
        Return InsertDataToExcel(strMessage, False)
    End Function
End Module
