' Part of the GmWebSearch stand-in: one date of a query, a year, quarter or month in Republic years.

''' <summary>A year, a quarter or a month; a cumulative month (JN) runs from January up to it.</summary>
Friend Class DatePeriod
    Public ReadOnly Kind As String
    Public ReadOnly Year As Integer
    Public ReadOnly Part As Integer
    Private ReadOnly m_blnCumulative As Boolean

    Public Sub New(ByVal strKind As String, ByVal intYear As Integer, ByVal intPart As Integer, ByVal blnCumulative As Boolean)
        Kind = strKind
        Year = intYear
        Part = intPart
        m_blnCumulative = blnCumulative
    End Sub

    ''' <summary>
    ''' Reads a begin or end date of the period's kind: "112", "112Q2" or "11205" in Republic years,
    ''' "2023", "2023Q2" or "202305" in Western ones. Nothing when the text does not fit.
    ''' </summary>
    Public Shared Function Parse(ByVal strPeriod As String, ByVal strText As String, ByVal blnRepublic As Boolean) As DatePeriod
        Dim strKind As String = GmWebSearch.KindOf(strPeriod)
        Dim intYearLen As Integer = If(blnRepublic, 3, 4)
        Dim intYear As Integer, intPart As Integer
        If strKind Is Nothing OrElse strText Is Nothing OrElse strText.Length < intYearLen OrElse Not Integer.TryParse(strText.Substring(0, intYearLen), intYear) Then Return Nothing
        If Not blnRepublic Then intYear -= 1911
        Dim strRest As String = strText.Substring(intYearLen)
        Select Case strKind
            Case "Y"
                If strRest <> "" Then Return Nothing
            Case "Q"
                If Not (strRest.Length = 2 AndAlso strRest(0) = "Q"c AndAlso Integer.TryParse(strRest.Substring(1), intPart) AndAlso intPart >= 1 AndAlso intPart <= 4) Then Return Nothing
            Case Else
                If Not (strRest.Length = 2 AndAlso Integer.TryParse(strRest, intPart) AndAlso intPart >= 1 AndAlso intPart <= 12) Then Return Nothing
        End Select
        Return New DatePeriod(strKind, intYear, intPart, strPeriod = "JN")
    End Function

    ''' <summary>
    ''' The dates from begin to end: the years for the periods with a year row (Y, YM, YQ; the last
    ''' year only when it ends with December or Q4), and the quarters or months for all but Y.
    ''' </summary>
    Public Shared Iterator Function Between(ByVal strPeriod As String, ByVal objBegin As DatePeriod, ByVal objEnd As DatePeriod) As IEnumerable(Of DatePeriod)
        Dim intLast As Integer = If(objBegin.Kind = "Q", 4, 12)
        For intYear As Integer = objBegin.Year To objEnd.Year
            If strPeriod.Contains("Y") AndAlso (intYear < objEnd.Year OrElse objEnd.Kind = "Y" OrElse objEnd.Part = intLast) Then
                Yield New DatePeriod("Y", intYear, 0, False)
            End If
            If objBegin.Kind <> "Y" Then
                For intPart As Integer = If(intYear = objBegin.Year, objBegin.Part, 1) To If(intYear = objEnd.Year, objEnd.Part, intLast)
                    Yield New DatePeriod(objBegin.Kind, intYear, intPart, strPeriod = "JN")
                Next
            End If
        Next
    End Function

    ''' <summary>The months whose figures add up to this date's, by number (year * 12 + month - 1).</summary>
    Public Function Months() As IEnumerable(Of Integer)
        Select Case Kind
            Case "Y" : Return Enumerable.Range(Year * 12, 12)
            Case "Q" : Return Enumerable.Range(Year * 12 + (Part - 1) * 3, 3)
        End Select
        If m_blnCumulative Then Return Enumerable.Range(Year * 12, Part)
        Return {Year * 12 + Part - 1}
    End Function

    ''' <summary>The Republic code: "112", "112Q2" or "11205".</summary>
    Public Function Code() As String
        Select Case Kind
            Case "Y" : Return Year.ToString("000")
            Case "Q" : Return Year.ToString("000") & "Q" & Part
        End Select
        Return Year.ToString("000") & Part.ToString("00")
    End Function
End Class
