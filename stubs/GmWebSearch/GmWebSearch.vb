' Stand-in for the GmWebSearch statistics search service: the eight operations that the add-in's
' generated client calls, answered from data.xml beside GmWebSearch.asmx.
Imports System.Globalization
Imports System.Web.Services

<WebService(Namespace:="http://tempuri.org/")>
Public Class GmWebSearch
    Inherits WebService

    Private Shared ReadOnly m_objData As DataSet = LoadData()

    Private Shared Function LoadData() As DataSet
        Dim objData As New DataSet()
        objData.ReadXml(IO.Path.Combine(System.Web.HttpRuntime.AppDomainAppPath, "data.xml"))
        Return objData
    End Function

    Private Shared Function Table(ByVal strName As String) As DataTable
        Return m_objData.Tables(strName)
    End Function

    <WebMethod()>
    Public Function GetDisplayCode() As String()
        Return (From row In Table("group").Select("display_code = '1'") Select CStr(row("dimension_group_code"))).ToArray()
    End Function

    <WebMethod()>
    Public Function addQuot(ByVal str As String) As String
        Return Quote(str)
    End Function

    ''' <summary>A string literal for a DataView filter, its quotes doubled.</summary>
    Private Shared Function Quote(ByVal str As String) As String
        Return "'" & If(str, "").Replace("'", "''") & "'"
    End Function

    <WebMethod()>
    Public Function transVal(ByVal str As String) As String
        Return Decimal.Parse(str, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The periods, code then name; one period when a code is given.</summary>
    <WebMethod()>
    Public Function PeriodDT(ByVal strCode As String, ByRef strDateYear As String, ByRef strDateQuarter As String, ByRef strDateMonth As String, ByRef strFieldGroupId As String) As DataTable
        Dim dt As DataTable = Table("period").Clone()
        For Each row As DataRow In Table("period").Select(If(String.IsNullOrEmpty(strCode), "", "code = " & Quote(strCode)))
            dt.ImportRow(row)
        Next
        Return dt
    End Function

    ''' <summary>The dates that have figures, newest first: a value and the text that the form shows.</summary>
    <WebMethod()>
    Public Function DateDT(ByVal strPeriod As String, ByVal blnRepublic As Boolean) As DataTable
        Dim strKind As String = KindOf(strPeriod)
        If strKind Is Nothing Then Return Nothing
        Dim dt As New DataTable("date")
        dt.Columns.Add("date_value")
        dt.Columns.Add("date_text")
        Dim objMonths As HashSet(Of Integer) = AllMonths()
        For intYear As Integer = objMonths.Max() \ 12 To objMonths.Min() \ 12 Step -1
            Dim strYear As String = If(blnRepublic, intYear.ToString("000"), (intYear + 1911).ToString())
            For intPart As Integer = If(strKind = "M", 12, If(strKind = "Q", 4, 1)) To 1 Step -1
                Dim objPeriod As New DatePeriod(strKind, intYear, intPart, False)
                If Not objPeriod.Months().All(Function(m) objMonths.Contains(m)) Then Continue For
                Select Case strKind
                    Case "M" : dt.Rows.Add(strYear & intPart.ToString("00"), strYear & "/" & intPart.ToString("00"))
                    Case "Q" : dt.Rows.Add(strYear & "Q" & intPart, strYear & "Q" & intPart)
                    Case Else : dt.Rows.Add(strYear, strYear)
                End Select
            Next
        Next
        Return dt
    End Function

    ''' <summary>Categories; items under them; the dimension groups of each item.</summary>
    <WebMethod()>
    Public Function GetCategoryDimensionDT(ByRef dt As DataTable, ByRef dtItem As DataTable, ByRef dtDimension As DataTable) As Boolean
        dt = Table("category").Copy()
        dtItem = New DataView(Table("item")).ToTable("item", False, "parent_category", "item_code", "item_name", "field_group_id")
        dtDimension = New DataTable("item_dimension")
        dtDimension.Columns.Add("item_code")
        dtDimension.Columns.Add("dimension_group_code")
        dtDimension.Columns.Add("group_name")
        For Each row As DataRow In Table("item_group").Rows
            dtDimension.Rows.Add(row("item_code"), row("dimension_group_code"), GroupOf(row("dimension_group_code"))("group_name"))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The dimensions of the group that an item's tree node names (category, item code, item name,
    ''' group code, group id): a depth tree, or a product tree with parent codes.
    ''' </summary>
    <WebMethod()>
    Public Function BindDimension(ByVal aryCode() As String, ByRef intFieldGroupId As Integer, ByRef blnBindProduct As Boolean) As DataTable
        Dim dt As New DataTable("dimension")
        Dim objItem As DataRow = Table("item").Select("item_code = " & Quote(aryCode(1))).FirstOrDefault()
        If objItem IsNot Nothing Then intFieldGroupId = CInt(objItem("field_group_id"))
        Dim strGroup As String = If(aryCode.Length > 3, aryCode(3), "")
        Dim objGroup As DataRow = If(strGroup = "", Nothing, GroupOf(strGroup))
        blnBindProduct = objGroup IsNot Nothing AndAlso CStr(objGroup("product")) = "1"
        For Each strColumn In If(blnBindProduct, {"parentcode", "code", "dimension_code", "dimension_group_code", "dimension_name", "field_group_id", "dimension_no"},
                                                 {"depth", "dimension_code", "dimension_name", "dimension_group_code", "dimension_no"})
            dt.Columns.Add(strColumn, If(strColumn = "depth", GetType(Integer), GetType(String)))
        Next
        If objGroup Is Nothing Then Return dt
        Dim strNo As String = Table("item_group").Select("item_code = " & Quote(aryCode(1)) & " and dimension_group_code = " & Quote(strGroup))(0)("dimension_no")
        For Each row As DataRow In Table("dimension").Select("dimension_group_code = " & Quote(strGroup))
            If blnBindProduct Then
                dt.Rows.Add(row("parent_code"), row("dimension_code"), row("dimension_code"), strGroup, row("dimension_name"), intFieldGroupId, strNo)
            Else
                dt.Rows.Add(DepthOf(row), row("dimension_code"), row("dimension_name"), strGroup, strNo)
            End If
        Next
        Return dt
    End Function

    ''' <summary>
    ''' One row per entry and date: each entry is "dimension code:dimension name:item code:item
    ''' name:group id:dimension number", split by strSplitSym; dimension number N matches
    ''' dimension_code_N, 0 the whole item. The date column is a Republic code whatever the
    ''' calendar of begin and end. A date whose months are not all there gets no row.
    ''' </summary>
    <WebMethod()>
    Public Function QueryData1(ByVal aryList() As String, ByVal strPeriod As String, ByVal strValueKind As String, ByVal blnRepublic As Boolean, ByVal strDateBegin As String, ByVal strDateEnd As String, ByRef strMessage As String, ByVal strSplitSym As String) As DataTable
        strMessage = ""
        Dim objBegin As DatePeriod = DatePeriod.Parse(strPeriod, strDateBegin, blnRepublic)
        Dim objEnd As DatePeriod = DatePeriod.Parse(strPeriod, strDateEnd, blnRepublic)
        If strValueKind <> "V" Then
            strMessage = "不支援的數值種類：" & strValueKind
            Return Nothing
        ElseIf objBegin Is Nothing OrElse objEnd Is Nothing Then
            strMessage = "日期格式錯誤！"
            Return Nothing
        ElseIf objBegin.Months().Last() > objEnd.Months().Last() Then
            strMessage = "起始日期不可大於終止日期！"
            Return Nothing
        End If
        Dim dt As New DataTable("data")
        dt.Columns.Add("item_code")
        For intNo As Integer = 1 To 5
            dt.Columns.Add("dimension_code_" & intNo)
        Next
        dt.Columns.Add("date")
        dt.Columns.Add("value", GetType(Decimal))
        dt.Columns.Add("format")
        dt.Columns.Add("unit")
        For Each strEntry As String In If(aryList, New String() {})
            Dim aryKey() As String = strEntry.Split(New String() {strSplitSym}, StringSplitOptions.None)
            Dim objItem As DataRow = If(aryKey.Length < 6, Nothing, Table("item").Select("item_code = " & Quote(aryKey(2))).FirstOrDefault())
            Dim intNo As Integer
            If objItem Is Nothing OrElse Not Integer.TryParse(aryKey(5), intNo) OrElse intNo < 0 OrElse intNo > 5 Then
                strMessage = "查無此統計項目：" & strEntry
                Return Nothing
            End If
            Dim objFigures As Dictionary(Of Integer, Decimal) = Figures(aryKey(2), If(intNo = 0, "", aryKey(0)))
            For Each objDate As DatePeriod In DatePeriod.Between(strPeriod, objBegin, objEnd)
                If Not objDate.Months().All(Function(m) objFigures.ContainsKey(m)) Then Continue For
                Dim row As DataRow = dt.Rows.Add(aryKey(2), "", "", "", "", "")
                If intNo > 0 Then row("dimension_code_" & intNo) = aryKey(0)
                row("date") = objDate.Code()
                row("value") = objDate.Months().Sum(Function(m) objFigures(m))
                row("format") = objItem("format")
                row("unit") = objItem("unit")
            Next
        Next
        Return dt
    End Function

    ''' <summary>M for the monthly periods, Q for the quarterly ones, Y for years; Nothing if unknown.</summary>
    Friend Shared Function KindOf(ByVal strPeriod As String) As String
        Select Case strPeriod
            Case "M", "YM", "JN", "EM" : Return "M"
            Case "Q", "YQ" : Return "Q"
            Case "Y" : Return "Y"
        End Select
        Return Nothing
    End Function

    Private Shared Function GroupOf(ByVal strGroup As String) As DataRow
        Return Table("group").Select("dimension_group_code = " & Quote(strGroup)).FirstOrDefault()
    End Function

    Private Shared Function DepthOf(ByVal row As DataRow) As Integer
        Dim strParent As String = CStr(row("parent_code"))
        If strParent = "" Then Return 1
        Return 1 + DepthOf(Table("dimension").Select("dimension_code = " & Quote(strParent))(0))
    End Function

    ''' <summary>A series' figures by month number (Republic year * 12 + month - 1).</summary>
    Private Shared Function Figures(ByVal strItem As String, ByVal strDimension As String) As Dictionary(Of Integer, Decimal)
        Dim objFigures As New Dictionary(Of Integer, Decimal)
        For Each row As DataRow In Table("figure").Rows
            If CStr(row("item_code")) <> strItem OrElse CStr(row("dimension_code")) <> strDimension Then Continue For
            Dim intMonth As Integer = DatePeriod.Parse("M", CStr(row("begin")), True).Months().First()
            For Each strValue As String In CStr(row("values")).Split(" "c)
                objFigures(intMonth) = Decimal.Parse(strValue, CultureInfo.InvariantCulture)
                intMonth += 1
            Next
        Next
        Return objFigures
    End Function

    Private Shared Function AllMonths() As HashSet(Of Integer)
        Dim objMonths As New HashSet(Of Integer)
        For Each row As DataRow In Table("figure").Rows
            objMonths.UnionWith(Figures(CStr(row("item_code")), CStr(row("dimension_code"))).Keys)
        Next
        Return objMonths
    End Function
End Class
