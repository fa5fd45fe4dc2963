''' <summary>
''' Lets the user build a query condition from a period, a calendar, a begin and end date, and an
''' ordered list of item and dimension entries picked from two trees, then preview or export it.
''' Load restores or resets m_objQueryCondition and binds the period, calendar, category tree and
''' date lists, while m_blnOnLoad keeps the combo handlers from converting dates. A period or
''' calendar change converts both date codes through the default DateValue property, rebinds the
''' date lists, and only then records the new setting. Clicking a leaf in tvItem1 either adds an
''' entry directly or fills tvDimension, whose AfterCheck adds entries and keeps the "全選" nodes in
''' step. Preview and export check the dates, then copy the selections into the shared Condition
''' before querying.
''' </summary>
Public Class frmMain1
    ''' <summary>
    ''' Number of entries in the default date span, counted from the end date back and including it;
    ''' BindDate uses it to pick the begin date on load.
    ''' </summary>
    Public Const DEFAULT_DATE_RANGE_MONTH As Integer = 13
    ''' <summary>
    ''' Chosen entries, kept parallel to lstSelected: entry i of this list is the text at index i of
    ''' the list box. ListOrderSwap depends on this.
    ''' </summary>
    Private m_objList As List(Of ListBoxValue)
    Private m_aryValue() As String
    ''' <summary>
    ''' Gate for CheckAllNodes. AfterCheck clears it while it sets a "全選" node itself, so that
    ''' change does not cascade to the sibling nodes.
    ''' </summary>
    Private m_blnTriggerCheckAll As Boolean
    ''' <summary>
    ''' Period selected when the saved condition has none.
    ''' </summary>
    Private m_strDefaultPeriod As String = PERIOD_MONTH
    ''' <summary>
    ''' True until Form_Load finishes binding. The combo handlers test it, so the selection changes
    ''' raised while binding do not convert dates.
    ''' </summary>
    Private m_blnOnLoad As Boolean = True
    ''' <summary>
    ''' Working copy of the condition; its period and calendar fields always describe how the date
    ''' lists are currently bound.
    ''' </summary>
    Private m_objQueryCondition As QueryCondition
    ''' <summary>
    ''' Win32 SendMessage declared with a TvItem passed by reference, so the structure is marshalled
    ''' to native memory for the message.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal Msg As Integer, ByVal wParam As System.IntPtr, ByRef lParam As TvItem) As System.IntPtr
    Private Const TVIF_STATE As Integer = 8
    Private Const TVIS_STATEIMAGEMASK As Integer = &HF000
    Private Const TV_FIRST As Integer = &H1100
    Private Const TVM_SETITEM As Integer = TV_FIRST + 63
    ''' <summary>
    ''' Sends TVM_SETITEM with only the state image bits set to 0, which removes the node's state
    ''' image; in a TreeView with CheckBoxes that image is the check box.
    ''' </summary>
    Private Sub HideCheckBox(ByVal tvw As TreeView, ByVal node As TreeNode)
        Dim tvi As New TvItem()
        tvi.hItem = node.Handle
        tvi.mask = TVIF_STATE
        tvi.stateMask = TVIS_STATEIMAGEMASK
        tvi.state = 0
        SendMessage(tvw.Handle, TVM_SETITEM, IntPtr.Zero, tvi)
    End Sub
    ''' <summary>
    ''' Sequential layout mirrors the native TVITEM structure field by field; reordering or removing
    ''' fields would change the offsets that TVM_SETITEM reads.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=8, CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Structure TvItem
        Public mask As Integer
        Public hItem As IntPtr
        Public state As Integer
        Public stateMask As Integer
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> Public lpszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public iSelectedImage As Integer
        Public cChildren As Integer
        Public lParam As IntPtr
    End Structure

    ''' <summary>
    ''' The bind order matters: BindDate reads cboPeriod and cboDateKind, so both must be bound
    ''' before it runs.
    ''' </summary>
    Private Sub frmMain1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the process-wide protocol for connections made through ServicePointManager later
        ' on.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
        ' LoadFromComment means a saved Condition is restored: its entries are listed in
        ' lstSelected in their stored order.
        If LoadFromComment Then
            m_objQueryCondition = Condition
            m_objList = m_objQueryCondition.m_objList
            Dim objItem As ListBoxValue
            For Each objItem In m_objList
                lstSelected.Items.Add(objItem.m_strText)
            Next
        Else
            ' A fresh condition: no period, Republic calendar, no dates. BindPeriod then fills in
            ' the default period.
            m_objQueryCondition.m_objList = New List(Of ListBoxValue)
            m_objQueryCondition.m_strPeriod = ""
            m_objQueryCondition.m_blnRepublic = True
            m_objQueryCondition.m_strDateBeg = ""
            m_objQueryCondition.m_strDateEnd = ""
        End If
        ' List is a reference type, so entries added through m_objList also show in
        ' m_objQueryCondition.m_objList until btnClear replaces m_objList.
        m_objList = m_objQueryCondition.m_objList

        ' If the periods cannot be bound, the rest of loading is skipped and m_blnOnLoad stays
        ' True, so the combo handlers never convert dates.
        If Not BindPeriod() Then Return
        BindDateKind()
        BindCategoryTree()
        BindDate()
        m_blnOnLoad = False
    End Sub
    Private Function BindPeriod() As Boolean
        Dim strMessage As String = ""
        Dim strDBMessage As String = ""
        Dim strDBError As String = ""
        Dim strSQL As String = ""

        ' Fetches the period list; a Nothing table means failure, and the message arguments are
        ' passed by reference for the callee to fill.
        Dim tbl As DataTable = g_gmserv.PeriodDT("", strMessage, strDBMessage, strDBError, strSQL)
        If IsNothing(tbl) Then
            Return False
        End If
        If Not setListItem(cboPeriod, tbl, False, False, "") Then
            Return False
        End If
        ' Uses the saved period when there is one. Otherwise it uses the default and records it,
        ' because DateValue and ChangeDateByPeriod read m_strPeriod as the period the lists are
        ' bound with.
        If Not m_objQueryCondition.m_strPeriod = "" Then
            cboPeriod.SelectedValue = m_objQueryCondition.m_strPeriod
        Else
            cboPeriod.SelectedValue = m_strDefaultPeriod
            m_objQueryCondition.m_strPeriod = m_strDefaultPeriod
        End If
        Return True
    End Function


    ''' <summary>
    ''' Builds the two calendar choices locally, Gregorian and Republic, as value/text rows.
    ''' </summary>
    Private Sub BindDateKind()
        Dim objTable As DataTable = InitNewDatatable()
        objTable.Rows.Add(New Object() {DATE_KIND_西元, "西元"})
        objTable.Rows.Add(New Object() {DATE_KIND_民國, "民國"})

        If setListItem(cboDateKind, objTable, False, False, "") = False Then Return

        ' Selects "1" when m_blnRepublic is set and "0" otherwise. The change event raised here
        ' does nothing, because m_blnOnLoad is still True.
        cboDateKind.SelectedValue = IIf(m_objQueryCondition.m_blnRepublic, "1", "0")
    End Sub
    ''' <summary>
    ''' Converts the shown begin and end codes from the recorded period (m_strPeriod) to the newly
    ''' chosen one, rebinds the lists, then records the new period.
    ''' </summary>
    Private Sub ChangeDateByPeriod()
        ' intDateLen is one more than the year width (3 Republic, 4 Gregorian), so Mid(..., 1,
        ' intDateLen - 1) is the year and Mid(..., intDateLen) is what follows it.
        Dim intDateLen As Integer = IIf(m_objQueryCondition.m_blnRepublic, 4, 5)
        Dim strYearFormat As String = IIf(m_objQueryCondition.m_blnRepublic, "000", "0000")
        Dim strDateBeg As String
        Dim strDateEnd As String
        Dim intNum As Integer
        Dim intYear As Integer
        ' Default result is the year alone. It is used when the new period matches no inner case,
        ' for example a change to year.
        strDateBeg = Mid(Me(cboDateBeg), 1, intDateLen - 1)
        strDateEnd = Mid(Me(cboDateEnd), 1, intDateLen - 1)

        Select Case m_objQueryCondition.m_strPeriod
            Case "M", "YM", "JN", "EM"
                Select Case cboPeriod.SelectedValue
                    Case "Q", "YQ"
                        ' Month to quarter: a month rounds up to its quarter, so month 05 gives
                        ' 5/3 = 1.67, rounded up to 2, giving year & "Q2".
                        intYear = Val(Mid(Me(cboDateBeg), 1, intDateLen - 1))
                        intNum = Math.Ceiling(Val(Mid(Me(cboDateBeg), intDateLen)) / 3)
                        strDateBeg = intYear.ToString(strYearFormat) & "Q" & intNum
                        intYear = Val(Mid(Me(cboDateEnd), 1, intDateLen - 1))
                        intNum = Math.Ceiling(Val(Mid(Me(cboDateEnd), intDateLen)) / 3)
                        strDateEnd = intYear.ToString(strYearFormat) & "Q" & intNum
                    ' Same family of monthly periods: the code is kept as it is.
                    Case "M", "YM", "JN", "EM"
                        strDateBeg = strDateBeg & Mid(Me(cboDateBeg), intDateLen)
                        strDateEnd = strDateEnd & Mid(Me(cboDateEnd), intDateLen)
                End Select
            Case "Q", "YQ"
                Select Case cboPeriod.SelectedValue
                    Case "M", "YM", "JN", "EM"
                        intYear = Val(Mid(Me(cboDateBeg), 1, intDateLen - 1))
                        ' Quarter to month: the digit after "Q" (position intDateLen + 1) is
                        ' multiplied by 3, so "Q2" becomes month "06", the last month of that
                        ' quarter.
                        intNum = Val(Mid(Me(cboDateBeg), intDateLen + 1)) * 3
                        strDateBeg = intYear.ToString(strYearFormat) & intNum.ToString("00")
                        intYear = Val(Mid(Me(cboDateEnd), 1, intDateLen - 1))
                        intNum = Val(Mid(Me(cboDateEnd), intDateLen + 1)) * 3
                        strDateEnd = intYear.ToString(strYearFormat) & intNum.ToString("00")
                    Case "Q", "YQ"
                        strDateBeg = strDateBeg & Mid(Me(cboDateBeg), intDateLen)
                        strDateEnd = strDateEnd & Mid(Me(cboDateEnd), intDateLen)
                End Select
            ' From a year, the year's first month ("01") or first quarter ("Q1") is taken.
            Case "Y"
                '重新顯示起始、截止日期
                Select Case cboPeriod.SelectedValue
                    Case "M", "YM", "JN", "EM"
                        intYear = Val(Me(cboDateBeg))
                        intNum = 1
                        strDateBeg = intYear.ToString(strYearFormat) & intNum.ToString("00")
                        intYear = Val(Me(cboDateEnd))
                        intNum = 1
                        strDateEnd = intYear.ToString(strYearFormat) & intNum.ToString("00")
                    Case "Q", "YQ"
                        intYear = Val(Me(cboDateBeg))
                        intNum = 1
                        strDateBeg = intYear.ToString(strYearFormat) & "Q" & intNum
                        intYear = Val(Me(cboDateEnd))
                        intNum = 1
                        strDateEnd = intYear.ToString(strYearFormat) & "Q" & intNum
                End Select
            ' An unrecognised previous period leaves the lists and m_strPeriod unchanged.
            Case Else
                Return
        End Select
        ' BindDate clamps these codes to the range of the new list before selecting them.
        BindDate(strDateBeg, strDateEnd)

        ' Recorded last, because the DateValue calls above must read the text in the old period.
        m_objQueryCondition.m_strPeriod = cboPeriod.SelectedValue
    End Sub
    ''' <summary>
    ''' Converts both date codes between the Gregorian and Republic calendars (offset 1911) when the
    ''' calendar combo changes, then rebinds.
    ''' </summary>
    Private Sub ChangeDateByDateKind()
        Dim strDateBeg As String
        Dim strDateEnd As String

        ' Does nothing when the recorded calendar already matches the selection.
        If m_objQueryCondition.m_blnRepublic = (cboDateKind.SelectedValue = DATE_KIND_民國) Then Return
        strDateBeg = Me(cboDateBeg)
        strDateEnd = Me(cboDateEnd)
        If m_objQueryCondition.m_blnRepublic = True Then
            ' Republic to Gregorian: "099Q4" gives 99 + 1911 = 2010, so "2010Q4". The rest of the
            ' code is kept from position 4.
            strDateBeg = CStr(CInt(Mid(strDateBeg, 1, 3)) + 1911).PadLeft(4, "0"c) & Mid(strDateBeg, 4)
            strDateEnd = CStr(CInt(Mid(strDateEnd, 1, 3)) + 1911).PadLeft(4, "0"c) & Mid(strDateEnd, 4)
        Else
            ' Gregorian to Republic: "2010Q4" gives 2010 - 1911 = 99, padded to "099", so "099Q4".
            strDateBeg = CStr(CInt(Mid(strDateBeg, 1, 4)) - 1911).PadLeft(3, "0"c) & Mid(strDateBeg, 5)
            strDateEnd = CStr(CInt(Mid(strDateEnd, 1, 4)) - 1911).PadLeft(3, "0"c) & Mid(strDateEnd, 5)
        End If
        ' cboDateKind already shows the new calendar, so BindDate fetches the lists in that
        ' calendar.
        BindDate(strDateBeg, strDateEnd)
        ' Recorded after conversion, so DateValue read the old calendar above.
        m_objQueryCondition.m_blnRepublic = (cboDateKind.SelectedValue = DATE_KIND_民國)

    End Sub
    ''' <summary>
    ''' Refills both date lists for the current period and calendar. On load it selects the saved
    ''' dates or a default span; afterwards it selects the given codes, clamped to the list's range.
    ''' </summary>
    Private Function BindDate(Optional ByVal strDateBeg As String = "" _
        , Optional ByVal strDateEnd As String = "") As Boolean
        Dim blnDateKind As Boolean = cboDateKind.SelectedValue = DATE_KIND_民國
        Dim tblDate As DataTable = g_gmserv.DateDT(cboPeriod.SelectedValue, blnDateKind)
        If IsNothing(tblDate) Then
            Return False
        End If
        ' Each combo gets its own table. Two combos bound to the same table would share one
        ' position in the form's binding context, so picking one date would move the other.
        Dim tblEnd As DataTable = tblDate.Copy
        If Not setListItem(cboDateBeg, tblDate, False, False, "") Then
            Return False
        End If
        If Not setListItem(cboDateEnd, tblEnd, False, False, "") Then
            Return False
        End If

        Dim iCurYear As Integer
        Dim strCurDate As String
        Dim strDate As String = ""

        iCurYear = Today.Year
        If blnDateKind Then
            iCurYear -= 1911
        End If

        ' Works out the default end code: the previous month or quarter in the chosen calendar,
        ' moving back a year when that falls in the previous year.
        Select Case cboPeriod.SelectedValue
            Case "M", "YM", "JN", "EM"
                '起始、截止只到上個月
                If Today.Month - 1 = 0 Then
                    iCurYear = iCurYear - 1
                    strDate = "12"
                Else
                    strDate = (Today.Month - 1).ToString("00")
                End If
            Case "Q", "YQ"
                '起始、截止只到上個季
                If -Int(-(Today.Month / 3)) - 1 = 0 Then
                    iCurYear = iCurYear - 1
                    strDate = "Q4"
                Else
                    strDate = "Q" & (-Int(-(Today.Month / 3)) - 1)
                End If
            ' For other periods strDate stays "", so the default code is the current year alone.
            Case Else
                strCurDate = ""
        End Select

        ' The year is zero-padded to the calendar's width: 3 digits Republic, 4 Gregorian.
        strCurDate = iCurYear.ToString(IIf(blnDateKind, "000", "0000")) & strDate
        If tblDate.Rows.Count > 0 Then
            If m_blnOnLoad Then
                ' Saved dates are restored only when both are present; otherwise the default span
                ' is chosen.
                If m_objQueryCondition.m_strDateBeg <> "" AndAlso m_objQueryCondition.m_strDateEnd <> "" Then
                    If Not m_objQueryCondition.m_strDateBeg = "" Then
                        cboDateBeg.SelectedValue = m_objQueryCondition.m_strDateBeg
                    End If
                    If Not m_objQueryCondition.m_strDateEnd = "" Then
                        cboDateEnd.SelectedValue = m_objQueryCondition.m_strDateEnd
                    End If
                Else
                    ' Item 0 is treated as the latest entry. A default later than it is clamped
                    ' down to it by string comparison, which works because codes in one list share
                    ' a fixed-width format.
                    If strCurDate > cboDateEnd.Items(0).Row(0) Then
                        strCurDate = cboDateEnd.Items(0).Row(0)
                    End If
                    cboDateEnd.SelectedValue = strCurDate
                    ' With fewer entries than the default range from the end date on, the begin
                    ' date is the oldest entry.
                    If cboDateBeg.Items.Count < cboDateEnd.SelectedIndex + DEFAULT_DATE_RANGE_MONTH Then
                        cboDateBeg.SelectedValue = CType(cboDateBeg.Items(cboDateBeg.Items.Count - 1), DataRowView).Row(0)
                    Else
                        ' The begin date is DEFAULT_DATE_RANGE_MONTH - 1 entries further down. End
                        ' at index 0 gives begin at index 12, 13 entries in all.
                        cboDateBeg.SelectedValue = CType(cboDateBeg.Items(cboDateEnd.SelectedIndex + DEFAULT_DATE_RANGE_MONTH - 1), DataRowView).Row(0)
                    End If
                End If
            Else
                ' The last item is treated as the oldest. A begin code before it is raised to it,
                ' and an end code after item 0 is lowered to item 0.
                If strDateBeg < CType(cboDateBeg.Items(cboDateBeg.Items.Count - 1), DataRowView).Row(0) Then
                    strDateBeg = CType(cboDateBeg.Items(cboDateBeg.Items.Count - 1), DataRowView).Row(0)
                End If
                If strDateEnd > CType(cboDateEnd.Items(0), DataRowView).Row(0) Then
                    strDateEnd = CType(cboDateEnd.Items(0), DataRowView).Row(0)
                End If
                cboDateBeg.SelectedValue = strDateBeg
                cboDateEnd.SelectedValue = strDateEnd
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds tvItem1 in three levels: categories, their items (matched by parent_category), and,
    ''' for items with several dimension rows, one child per dimension group. Leaf tags are
    ''' "category:item_code:item_name:dimension_group_code:field_group_id".
    ''' </summary>
    Private Function BindCategoryTree() As Boolean
        Dim tblCategory As DataTable = Nothing
        Dim tblCategoryGroup As DataTable = Nothing
        Dim tblDimension As DataTable = Nothing
        If Not g_gmserv.GetCategoryDimensionDT(tblCategory, tblCategoryGroup, tblDimension) Then
            Return False
        End If
        Dim dvItem As New DataView(tblCategoryGroup)
        Dim dvDimension As New DataView(tblDimension)
        Dim rowP, rowCh As DataRow
        Dim row As DataRow
        Dim nodeTreeP As New TreeNode()
        Dim nodeTreeCh As TreeNode
        Dim nodeTreeGCh As TreeNode
        Dim strCategory As String
        Dim strItem As String
        Dim intItemId As Integer
        Dim intDimensionId As Integer
        Dim i As Integer
        Dim intGroupId As Integer

        tvItem1.Nodes.Clear()
        For i = 0 To tblCategory.Rows.Count - 1
            nodeTreeP = New TreeNode()
            rowP = tblCategory.Rows(i)
            strCategory = rowP.Item("category_code")
            nodeTreeP.Tag = strCategory
            nodeTreeP.Text = rowP.Item("category_name")
            ' addQuot builds the quoted literal for the DataView filter on the category code.
            dvItem.RowFilter = "parent_category = " & g_gmserv.addQuot(strCategory)

            For intItemId = 0 To dvItem.Count - 1
                nodeTreeCh = New TreeNode()
                rowCh = dvItem(intItemId).Row
                strItem = rowCh.Item("item_code")
                nodeTreeCh.Text = rowCh.Item("item_name")
                intGroupId = rowCh.Item("field_group_id")

                dvDimension.RowFilter = "item_code = " & g_gmserv.addQuot(strItem)
                ' Exactly one dimension row with a group code: the item itself is the leaf and
                ' carries that group code.
                If dvDimension.Count = 1 AndAlso dvDimension(0).Item("dimension_group_code") <> "" Then
                    row = dvDimension(0).Row
                    nodeTreeCh.Tag = Join(New String() _
                        {strCategory, row.Item("item_code"), nodeTreeCh.Text, row.Item("dimension_group_code"), intGroupId}, ":")
                    row = Nothing
                ElseIf (dvDimension.Count = 1 AndAlso dvDimension(0).Item("dimension_group_code") = "") Or dvDimension.Count = 0 Then
                    nodeTreeCh.Tag = Join(New String() _
                        {strCategory, strItem, nodeTreeCh.Text, "", intGroupId}, ":")
                Else
                    ' Several dimension rows: the item becomes a parent, and each group becomes a
                    ' grandchild leaf with its own tag and the group's name as text.
                    For intDimensionId = 0 To dvDimension.Count - 1
                        nodeTreeGCh = New TreeNode()
                        row = dvDimension(intDimensionId).Row

                        nodeTreeGCh.Tag = Join(New String() _
                            {strCategory, row.Item("item_code"), nodeTreeCh.Text, row.Item("dimension_group_code"), intGroupId}, ":")
                        nodeTreeGCh.Text = row.Item("group_name")
                        row = Nothing

                        nodeTreeCh.Nodes.Add(nodeTreeGCh)
                    Next
                End If
                nodeTreeP.Nodes.Add(nodeTreeCh)
            Next

            tvItem1.Nodes.Add(nodeTreeP)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Converts dates only after loading, since binding cboPeriod during load raises this event
    ''' too.
    ''' </summary>
    Private Sub cboPeriod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPeriod.SelectedIndexChanged
        If m_blnOnLoad = False Then
            ChangeDateByPeriod()
        End If
    End Sub

    Private Sub cboDateKind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDateKind.SelectedIndexChanged
        If m_blnOnLoad = False Then
            ChangeDateByDateKind()
        End If
    End Sub

    ''' <summary>
    ''' Collapses the clicked node's siblings. For a leaf item it asks BindDimension for the item's
    ''' dimensions, then adds the item straight to the list or fills tvDimension for checking.
    ''' </summary>
    Private Sub tvItem1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvItem1.NodeMouseClick
        Dim aryTag As String()
        Dim aryDimensionNode(10) As TreeNode
        Dim blnIsProduct As Boolean
        Dim tblDimension As DataTable
        Dim dvRow As DataView
        Dim intNumber As Integer
        Dim intDimensionId As Integer
        Dim intUpperId As Integer

        Dim objNodes As TreeNodeCollection
        Dim objNode As TreeNode = e.Node
        Dim objItem As ListBoxValue = Nothing
        Dim row As DataRow
        Dim nodeTree As TreeNode
        If IsNothing(objNode.Parent) Then
            objNodes = tvItem1.Nodes
        Else
            objNodes = objNode.Parent.Nodes
        End If
        For Each nodeBrother As TreeNode In objNodes
            If Not nodeBrother Is objNode Then
                nodeBrother.Collapse()
            End If
        Next
        ' Only leaf items act; parent nodes and categories just expand and collapse.
        If objNode.Nodes.Count = 0 AndAlso Not IsNothing(objNode.Parent) Then
            ' Tag fields used here: 1 item code, 2 item name, 3 dimension group code.
            aryTag = Split(objNode.Tag, ":")
            ' intUpperId and blnIsProduct are passed by reference and set by BindDimension.
            tblDimension = g_gmserv.BindDimension(aryTag, intUpperId, blnIsProduct)
            tvDimension.Nodes.Clear()
            ' No dimension rows or no group code: the item is added as an entry with an empty
            ' dimension code and dimension number 0, in the same six-field layout as dimension
            ' leaf tags.
            If tblDimension.Rows.Count = 0 OrElse aryTag(3) = "" Then
                Dim strTag As String = Join(New String() {"", "", aryTag(1), aryTag(2), intUpperId, 0}, ":")
                ' Duplicates are found by the full tag; a repeat click returns without adding.
                For Each objExisting As ListBoxValue In m_objList
                    If objExisting.m_strValue = strTag Then
                        Return
                    End If
                Next
                objItem.m_strText = objNode.Text
                objItem.m_strValue = strTag
                m_objList.Add(objItem)
                lstSelected.Items.Add(objNode.Text)
            Else
                If blnIsProduct Then
                    ' Product dimensions form a parentcode hierarchy and are built recursively.
                    ' Their "全選" nodes start at depth 3 and are skipped for groups of parents.
                    AddNodes(tblDimension, tvDimension, Nothing, aryTag, "")
                    AddCheckAllNode(tvDimension.Nodes, 0, 3, "全選", True)
                Else
                    ' Other dimensions arrive as flat rows with a depth. Each row is attached
                    ' under the last node seen at the level above, so a parent row must come
                    ' before its children.
                    For Each row In tblDimension.Rows
                        ' 建立深度
                        intNumber = row.Item("depth")

                        ' 建立項目名稱
                        nodeTree = New TreeNode
                        nodeTree.Text = row.Item("dimension_name").ToString().Trim()
                        ' For groups listed by GetDisplayCode, the text is prefixed with the
                        ' dimension code minus the group code: code "AB12" in group "AB" shows as
                        ' "(12)".
                        If g_gmserv.GetDisplayCode.Contains(row.Item("dimension_group_code")) Then
                            nodeTree.Text = "(" & Replace(row.Item("dimension_code"), row.Item("dimension_group_code"), "") & ")" & nodeTree.Text
                        End If

                        ' 建立ID
                        If intDimensionId = 0 Then
                            dvRow = New DataView(tblDimension)
                            dvRow.RowFilter = "depth=" & g_gmserv.transVal(row.Item("depth")) _
                                & " and dimension_group_code = " & g_gmserv.addQuot(row.Item("dimension_group_code"))
                        End If

                        ' Dimension leaf tag:
                        ' dimension_code:dimension_name:item_code:item_name:upper id:dimension_no,
                        ' split by AfterCheck and btnPreview through DimenValue.
                        nodeTree.Tag = Join(New String() _
                        {row.Item("dimension_code"), row.Item("dimension_name").ToString().Trim() _
                        , aryTag(1), aryTag(2), intUpperId, row.Item("dimension_no")}, ":")

                        ' aryDimensionNode holds the most recent node per depth, indexes 0 to 10.
                        aryDimensionNode(row.Item("depth")) = nodeTree

                        ' 將Node加入tree中
                        If row.Item("depth") - 1 = 0 Then
                            tvDimension.Nodes.Add(nodeTree)
                        Else
                            ' A depth with no earlier node at the level above leaves a Nothing
                            ' slot here.
                            aryDimensionNode(row.Item("depth") - 1).Nodes.Add(nodeTree)
                        End If

                        intDimensionId += 1
                    Next
                    ' Depth start 0: every sibling group with more than one node gets a "全選" node.
                    AddCheckAllNode(tvDimension.Nodes, 0, 0, "全選", False)
                End If

                tvDimension.ExpandAll()
                tvDimension.SelectedNode = tvDimension.Nodes(0)
                ' Turns check-all cascading back on now that the tree is built.
                m_blnTriggerCheckAll = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recursively adds the rows whose parentcode equals strParent ("" for roots) under objNode, or
    ''' at the root of objTree, and descends into each row's code.
    ''' </summary>
    Private Sub AddNodes(ByVal dt As DataTable, ByVal objTree As TreeView, ByVal objNode As TreeNode, ByVal aryCode As String(), ByVal strParent As String)
        Dim dv As DataView = New DataView(dt)
        Dim dv_check As DataView = New DataView(dt)
        Dim row As DataRowView
        Dim i As Integer
        ' The parent code is inserted between single quotes as it stands.
        dv.RowFilter = "parentcode = '" & strParent & "'"
        If dv.Count = 0 Then
            Exit Sub
        End If
        For i = 0 To dv.Count - 1
            row = dv(i)
            dv_check.RowFilter = "parentcode = '" & row.Item("code") & "'"

            ' Display prefix is the dimension code with the group code removed, shown in
            ' parentheses before the name.
            Dim strPrefix As String = Replace(row.Item("dimension_code"), row.Item("dimension_group_code"), "")
            Dim objNodeTemp As TreeNode = New TreeNode
            objNodeTemp.Text = "(" & strPrefix & ")"
            objNodeTemp.Text += row.Item("dimension_name").ToString().Trim()

            ' Only rows with no children get a tag. Their upper-id field is field_group_id rather
            ' than BindDimension's id.
            If dv_check.Count = 0 Then
                objNodeTemp.Tag = Join(New String() {row.Item("dimension_code"), row.Item("dimension_name").ToString().Trim() _
                        , aryCode(1), aryCode(2), row.Item("field_group_id"), row.Item("dimension_no")}, ":")
            End If
            If strParent = "" Then
                objTree.Nodes.Add(objNodeTemp)
            Else
                objNode.Nodes.Add(objNodeTemp)
            End If

            ' 如果有以下項目則將checkboxs隱藏
            If Not (dv_check.Count = 0 And row.Item("dimension_group_code") <> "") Then
                ' The check box stays only on leaves with a dimension group code; parents and
                ' group-less leaves cannot be checked.
                HideCheckBox(objTree, objNodeTemp)
            End If

            AddNodes(dt, objTree, objNodeTemp, aryCode, row.Item("code"))
        Next
    End Sub

    ''' <summary>
    ''' Walks the tree and inserts a "全選" node at index 0 of every node collection at level
    ''' intDepthStart or deeper that has more than one node. The depth passed in is the level of the
    ''' collection's nodes.
    ''' </summary>
    Sub AddCheckAllNode(ByVal objNodeCollection As TreeNodeCollection, ByVal intDepth As Integer, ByVal intDepthStart As Integer, ByVal strCheckAll As String, ByVal blnProduct As Boolean)
        Dim intNodeCount As Integer = objNodeCollection.Count
        Dim objNode As TreeNode

        ' A lone node gets no "全選" node, so AfterCheck returns early for such levels.
        If intDepth >= intDepthStart AndAlso intNodeCount > 1 Then
            ' 當點選的項目為"品名合集"時略過不顯示全選
            If Not (blnProduct And objNodeCollection(0).Nodes.Count > 0) Then
                objNode = New TreeNode()
                objNode.Text = strCheckAll
                objNodeCollection.Insert(0, objNode)
            End If
        End If

        ' The recursion also visits the inserted "全選" node, which has no children, so nothing more
        ' is added.
        For Each objNode In objNodeCollection
            AddCheckAllNode(objNode.Nodes, objNode.Level + 1, intDepthStart, strCheckAll, blnProduct)
        Next
    End Sub

    ''' <summary>
    ''' Sets every sibling except "全選" to blnChecked. Each change raises AfterCheck for that node,
    ''' which adds checked entries and updates the "全選" box under the flag.
    ''' </summary>
    Private Sub CheckAllNodes(ByVal objNodeCollection As TreeNodeCollection, ByVal blnChecked As Boolean)
        If Not m_blnTriggerCheckAll Then
            Return
        End If
        ' Unchecking removes nothing from m_objList; entries leave only through btnRemove or
        ' btnClear.
        For Each objNode As TreeNode In objNodeCollection
            If Not objNode.Text.Contains("全選") Then
                objNode.Checked = blnChecked
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks both shown date texts against the period's format, then checks that begin is not
    ''' after end. Shows a message and returns False on the first failure.
    ''' </summary>
    Private Function CheckBegEndDate() As Boolean
        Dim intMonthNum As Integer
        Dim intDateLen As Integer
        If cboDateKind.SelectedValue = DATE_KIND_民國 Then
            intDateLen = 3
        Else
            intDateLen = 4
        End If

        ' Expected shapes: month "year/MM" (3 extra characters), quarter "yearQn" (2 extra),
        ' otherwise the year alone.
        Select Case cboPeriod.SelectedValue
            Case "M", "YM", "JN", "EM"
                intMonthNum = 3
                If Not DateFormatCheck(cboDateBeg.Text, intDateLen, intMonthNum, "/") Then
                    MsgBox("起始日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                ElseIf Not DateFormatCheck(cboDateEnd.Text, intDateLen, intMonthNum, "/") Then
                    MsgBox("終止日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                End If
            Case "Q", "YQ"
                intMonthNum = 2
                If Not DateFormatCheck(cboDateBeg.Text, intDateLen, intMonthNum, "Q") Then
                    MsgBox("起始日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                ElseIf Not DateFormatCheck(cboDateEnd.Text, intDateLen, intMonthNum, "Q") Then
                    MsgBox("終止日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                End If
            Case Else
                If Not DateFormatCheck(cboDateBeg.Text, intDateLen) Then
                    MsgBox("起始日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                ElseIf Not DateFormatCheck(cboDateEnd.Text, intDateLen) Then
                    MsgBox("終止日期格式錯誤！", MsgBoxStyle.Information)
                    Return False
                End If
        End Select
        ' Plain string comparison; valid because both texts passed the same fixed-width format.
        If cboDateEnd.Text < cboDateBeg.Text Then
            MsgBox("起始日期不可大於終止日期！", MsgBoxStyle.Information)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' True when strDate has exactly intNum + intMonthNum characters, starts with intNum digits
    ''' and, when a separator is given, has it right after the year followed by a numeric rest. For
    ''' example "099Q4" with 3, 2, "Q" passes.
    ''' </summary>
    Private Function DateFormatCheck(ByVal strDate As String _
        , ByVal intNum As Integer, Optional ByVal intMonthNum As Integer = 0, Optional ByVal strSeperate As String = "") As Boolean
        If Not Len(strDate) = intMonthNum + intNum Then
            Return False
        ElseIf Not IsNumeric(Mid(strDate, 1, intNum)) Then
            Return False
        End If

        If intMonthNum > 0 And Not strSeperate = "" Then
            If Not Mid(strDate, intNum + 1, 1) = strSeperate _
                OrElse Not IsNumeric(Mid(strDate, intNum + 2)) Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' When a dimension node is checked, adds it to the selection; then updates the "全選" node of
    ''' its level to match whether all its siblings are checked.
    ''' </summary>
    Private Sub tvDimension_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDimension.AfterCheck
        Dim aryTag As String()
        Dim intCount As Integer
        Dim i As Integer
        Dim objItem As ListBoxValue
        Dim objNodes As TreeNodeCollection
        If IsNothing(e.Node.Parent) Then
            objNodes = tvDimension.Nodes
        Else
            objNodes = e.Node.Parent.Nodes
        End If

        Dim strText As String = e.Node.Text
        Dim strTag As String = e.Node.Tag
        Dim strItem As String
        Dim strDimension As String
        Dim posParen As Integer

        ' A "全選" node only cascades, and only when m_blnTriggerCheckAll is on.
        If strText.Contains("全選") Then
            ' 點選"全選"項目時勾選或取消勾選全部子項目
            CheckAllNodes(objNodes, e.Node.Checked)
            Return
        End If

        ' 建立儲存值所需的資訊
        If e.Node.Checked = True Then
            ' Nodes without a tag (parents) give a Nothing strTag here.
            aryTag = strTag.Split(":"c)
            strItem = aryTag(DimenValue.ItemName)

            ' 檢查是否已有相同項目存在
            For Each objExisting As ListBoxValue In m_objList
                If objExisting.m_strValue = strTag Then
                    Return
                End If
            Next
            strDimension = strText
            ' Drops a leading "(...)" prefix from the shown text, so "(12)Name" becomes "Name".
            If InStr(strDimension, "(") = 1 Then
                posParen = InStr(strDimension, ")")
                If posParen <> -1 Then
                    strDimension = Mid(strDimension, posParen + 1)
                End If
            End If
            ' The entry text combines item and dimension as "item：dimension", unless the dimension
            ' name equals the item name.
            If strDimension <> strItem Then
                strDimension = strItem & "：" & strDimension
            End If

            ' 將項目加入m_objList中
            objItem.m_strText = strDimension
            objItem.m_strValue = strTag
            m_objList.Add(objItem)
            lstSelected.Items.Add(strDimension)
        End If

        ' Counts checked siblings from index 1 on, since index 0 is the "全選" node on levels that
        ' have one.
        intCount = 0
        If objNodes.Count > 1 Then
            For i = 1 To objNodes.Count - 1
                If objNodes(i).Checked = True Then
                    intCount += 1
                End If
            Next
        End If


        ' Setting objNodes(0).Checked raises AfterCheck for the select-all node. With the flag
        ' off, CheckAllNodes returns at once and the siblings keep their state. A level without
        ' a select-all node is left as it is.
        If Not objNodes(0).Text.Contains("全選") Then Return
        m_blnTriggerCheckAll = False
        ' "全選" is checked exactly when every other sibling is checked.
        If intCount = objNodes.Count - 1 Then
            ' "全選"打勾
            objNodes(0).Checked = True
        Else
            ' "全選"取消勾選
            objNodes(0).Checked = False
        End If
        m_blnTriggerCheckAll = True
    End Sub
    ''' <summary>
    ''' For each selected text, removes every m_objList entry with that text, then removes that text
    ''' from lstSelected; walking backwards keeps the remaining indexes valid.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim i As Integer
        Dim j As Integer
        Dim objItem As ListBoxValue
        Dim strItem As String
        For i = lstSelected.SelectedItems.Count - 1 To 0 Step -1
            strItem = lstSelected.SelectedItems(i)
            For j = m_objList.Count - 1 To 0 Step -1
                objItem = m_objList(j)
                If objItem.m_strText = strItem Then
                    m_objList.Remove(objItem)
                End If
            Next
            lstSelected.Items.Remove(strItem)
        Next
    End Sub
    ''' <summary>
    ''' After confirmation, resets both trees' view and starts a new entry list; m_objQueryCondition
    ''' keeps the old list until preview or export copies m_objList in.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If MsgBox("是否清除條件？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            tvItem1.CollapseAll()
            tvDimension.Nodes.Clear()
            lstSelected.Items.Clear()
            m_objList = New List(Of ListBoxValue)
        End If

    End Sub
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        ListOrderSwap(True)
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        ListOrderSwap(False)
    End Sub
    ''' <summary>
    ''' Moves each selected entry one step up or down, in both m_objList and lstSelected, keeping
    ''' the two parallel and the selection on the moved items.
    ''' </summary>
    Private Sub ListOrderSwap(ByVal blnUp As Boolean)
        Dim objSrc As ListBoxValue
        Dim strItem As String
        Dim i As Integer
        Dim j As Integer
        Dim objSelectedIdxs As New List(Of Integer)
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim intStep As Integer
        Dim intPos As Integer
        ' Up visits indexes 1 to Count-1 in ascending order, swapping with j-1; Down visits
        ' Count-2 to 0 in descending order, swapping with j+1. Index 0 never moves up and the last
        ' index never moves down.
        If blnUp Then
            intStart = 1
            intEnd = m_objList.Count - 1
            intStep = -1
        Else
            intStart = m_objList.Count - 1 - 1
            intEnd = 0
            intStep = 1
        End If

        For i = 0 To lstSelected.SelectedIndices.Count - 1
            objSelectedIdxs.Add(lstSelected.SelectedIndices(i))
        Next
        For j = intStart To intEnd Step -intStep
            intPos = objSelectedIdxs.IndexOf(j)
            If intPos >= 0 Then
                ' An item only moves when the target slot is not itself selected. Selected {2,3}
                ' moving up: 2 swaps to 1, then 3 finds 2 free and swaps, giving {1,2}.
                If objSelectedIdxs.IndexOf(objSelectedIdxs(intPos) + intStep) <= -1 Then
                    objSrc = m_objList(j)
                    m_objList(j) = m_objList(j + intStep)
                    m_objList(j + intStep) = objSrc
                    strItem = lstSelected.Items(j)
                    lstSelected.Items(j) = lstSelected.Items(j + intStep)
                    lstSelected.Items(j + intStep) = strItem
                    lstSelected.SetSelected(j + intStep, True)
                    lstSelected.SetSelected(j, False)
                    ' The tracked index is updated so the next index's check sees the slot it has
                    ' just left.
                    objSelectedIdxs(intPos) = j + intStep
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Validates the dates, stores the condition in the shared Condition, runs CheckAndQuery and
    ''' shows the result in frmPreview as a date column plus one column per entry.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Dim frm As New frmPreview
        Dim dt As New DataTable
        Dim aryDimension() As String
        Dim aryDimensionData(,) As Object
        Dim strTag As String
        Dim strItemCode As String
        Dim strDimenCode As String
        Dim i As Integer

        Dim strMessage As String = ""

        If Not CheckBegEndDate() Then Return
        m_objQueryCondition.m_objList = m_objList
        m_objQueryCondition.m_strDateBeg = Me(cboDateBeg)
        m_objQueryCondition.m_strDateEnd = Me(cboDateEnd)
        ' Condition must be set before CheckAndQuery runs.
        Condition = m_objQueryCondition
        LoadFromComment = False
        aryDimensionData = CheckAndQuery(False, strMessage, frm.grdPreview)
        ' Nothing means no data; the message is shown only when CheckAndQuery set one.
        If IsNothing(aryDimensionData) Then
            If Not strMessage = "" Then
                MsgBox(strMessage, MsgBoxStyle.Information)
            End If
            Return
        End If

        dt.Columns.Add("date", GetType(String))
        ' One column per entry in list order, named "item code dimension code" from the tag's
        ' DimenValue fields.
        For i = 0 To m_objList.Count - 1
            strTag = m_objList(i).m_strValue
            aryDimension = strTag.Split(":"c)
            strItemCode = aryDimension(DimenValue.ItemCode)
            strDimenCode = aryDimension(DimenValue.Code)
            dt.Columns.Add(strItemCode & " " & strDimenCode, GetType(String))
        Next
        SetArrayToDT(dt, aryDimensionData)
        frm.grdPreview.DataSource = dt

        ' Modal, so the form is disposed only after it closes.
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Same preparation as preview, then writes the data to Excel, to a new sheet when chkNewSheet
    ''' is checked.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim strMessage As String = ""

        ' 清除Condition的存檔狀態，避免值序保存
        LoadFromComment = False
        If Not CheckBegEndDate() Then Return
        m_objQueryCondition.m_objList = m_objList
        m_objQueryCondition.m_strDateBeg = Me(cboDateBeg)
        m_objQueryCondition.m_strDateEnd = Me(cboDateEnd)
        Condition = m_objQueryCondition
        ' The message is shown only when the insert returns True and a message was set.
        If InsertDataToExcel(strMessage, chkNewSheet.Checked) Then
            If Not strMessage = "" Then
                MsgBox(strMessage, MsgBoxStyle.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the code in the calendar shown, as the date lists' values are: "2023/05" gives
    ''' "202305", "112/05" gives "11205", "112Q2" stays "112Q2", and a year "2023" stays "2023".
    ''' The text is read by the period and calendar that the lists were bound with, which the
    ''' combo handlers record only after converting, so it reads the old text while they convert.
    ''' </summary>
    Friend Default ReadOnly Property [DateValue](ByVal cbo As ComboBox) As String
        Get
            Dim intDateLen As Integer = 3
            Dim strDate As String = ""
            strDate = Mid(cbo.Text, 1, intDateLen)
            ' Width of the year part: 3 characters for Republic, 4 for Gregorian.
            If Not m_objQueryCondition.m_blnRepublic Then
                intDateLen = 4
                strDate = Mid(cbo.Text, 1, intDateLen)
            End If
            ' For periods other than month or quarter, anything after the year characters is
            ' dropped.
            Select Case m_objQueryCondition.m_strPeriod
                Case "M", "YM", "JN", "EM"
                    strDate = strDate & Mid(cbo.Text, intDateLen + 2)
                Case "Q", "YQ"
                    strDate = strDate & Mid(cbo.Text, intDateLen + 1)
            End Select
            Return strDate
        End Get
    End Property
End Class
