' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): Excel can't be had here, so
' this keeps a workbook in memory with the members that the add-in and the host program call.
Namespace Microsoft.Office.Interop.Excel
    Public Enum XlHAlign
        xlHAlignRight = -4152
    End Enum

    Public Class Application
        Public ReadOnly Property Worksheets As Sheets
        Public Property ActiveSheet As Worksheet
        Public Property ActiveCell As Range

        ''' <summary>Excel starts with one empty sheet.</summary>
        Public Sub New()
            Worksheets = New Sheets(Me)
            Worksheets.Add()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly m_objApplication As Application
        Private ReadOnly m_lstSheets As New List(Of Worksheet)
        Private m_intAdded As Integer

        Friend Sub New(ByVal objApplication As Application)
            m_objApplication = objApplication
        End Sub

        ''' <summary>As in Excel, the new sheet goes before the active one and becomes active.</summary>
        Public Function Add() As Worksheet
            m_intAdded += 1
            Dim objSheet As New Worksheet(m_objApplication, "Sheet" & m_intAdded)
            m_lstSheets.Insert(Math.Max(0, m_lstSheets.IndexOf(m_objApplication.ActiveSheet)), objSheet)
            m_objApplication.ActiveSheet = objSheet
            Return objSheet
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstSheets.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lstSheets.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend Class Cell
            Public Value As Object
            Public NumberFormatLocal As String = "G/通用格式"
            Public HorizontalAlignment As Object
            Public Comment As Comment
        End Class

        Friend ReadOnly m_dicCells As New Dictionary(Of (Integer, Integer), Cell)
        Public ReadOnly Property Application As Application
        Public Property Name As String

        Friend Sub New(ByVal objApplication As Application, ByVal strName As String)
            Application = objApplication
            Name = strName
        End Sub

        Friend Function GetCell(ByVal intRow As Integer, ByVal intColumn As Integer) As Cell
            If Not m_dicCells.ContainsKey((intRow, intColumn)) Then m_dicCells((intRow, intColumn)) = New Cell
            Return m_dicCells((intRow, intColumn))
        End Function

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
            Get
                Return New Range(Me, Math.Min(Cell1.Row, Cell2.Row), Math.Min(Cell1.Column, Cell2.Column),
                                 Math.Max(Cell1.Row, Cell2.Row), Math.Max(Cell1.Column, Cell2.Column))
            End Get
        End Property

        ''' <summary>From A1 to the last row and column that hold a value or a comment.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                ' The range here always starts at A1. In Excel, the used range starts at the first
                ' used cell and also counts cells that only carry formatting.
                Dim intRow As Integer = 1, intColumn As Integer = 1
                For Each kv In m_dicCells
                    If kv.Value.Value IsNot Nothing OrElse kv.Value.Comment IsNot Nothing Then
                        intRow = Math.Max(intRow, kv.Key.Item1)
                        intColumn = Math.Max(intColumn, kv.Key.Item2)
                    End If
                Next
                Return New Range(Me, 1, 1, intRow, intColumn)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                ' Gives the used range, unlike Excel, where Columns covers every column of the
                ' sheet.
                Return UsedRange
            End Get
        End Property

        Public ReadOnly Property Comments As Comments
            Get
                Return New Comments(From kv In m_dicCells Where kv.Value.Comment IsNot Nothing
                                    Order By kv.Key.Item1, kv.Key.Item2 Select kv.Value.Comment)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_objSheet As Worksheet
        Private ReadOnly m_intLastRow As Integer
        Private ReadOnly m_intLastColumn As Integer
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Friend Sub New(ByVal objSheet As Worksheet, ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intLastRow As Integer, ByVal intLastColumn As Integer)
            m_objSheet = objSheet
            Row = intRow
            Column = intColumn
            m_intLastRow = intLastRow
            m_intLastColumn = intLastColumn
        End Sub

        Private Iterator Function EachCell() As IEnumerable(Of Worksheet.Cell)
            For intRow As Integer = Row To m_intLastRow
                For intColumn As Integer = Column To m_intLastColumn
                    Yield m_objSheet.GetCell(intRow, intColumn)
                Next
            Next
        End Function

        Private ReadOnly Property FirstCell As Worksheet.Cell
            Get
                Return m_objSheet.GetCell(Row, Column)
            End Get
        End Property

        ''' <summary>
        ''' One cell gives its value, a block a 1-based 2-D array. Setting a 2-D array fills the block
        ''' from its top left; any other value goes into every cell of the block.
        ''' </summary>
        Public Property Value As Object
            Get
                If Row = m_intLastRow AndAlso Column = m_intLastColumn Then Return FirstCell.Value
                Dim aryValue(,) As Object = CType(Array.CreateInstance(GetType(Object), New Integer() {m_intLastRow - Row + 1, m_intLastColumn - Column + 1}, New Integer() {1, 1}), Object(,))
                For intRow As Integer = Row To m_intLastRow
                    For intColumn As Integer = Column To m_intLastColumn
                        aryValue(intRow - Row + 1, intColumn - Column + 1) = m_objSheet.GetCell(intRow, intColumn).Value
                    Next
                Next
                Return aryValue
            End Get
            Set(ByVal value As Object)
                Dim aryValue As Array = TryCast(value, Array)
                For intRow As Integer = Row To m_intLastRow
                    For intColumn As Integer = Column To m_intLastColumn
                        ' Unlike Excel, a 1-D array is not spread along a row but stored whole in
                        ' each cell. Cells beyond a smaller 2-D array keep their old values, where
                        ' Excel writes #N/A.
                        If aryValue Is Nothing OrElse aryValue.Rank <> 2 Then
                            m_objSheet.GetCell(intRow, intColumn).Value = value
                        ElseIf intRow - Row <= aryValue.GetUpperBound(0) - aryValue.GetLowerBound(0) AndAlso intColumn - Column <= aryValue.GetUpperBound(1) - aryValue.GetLowerBound(1) Then
                            Dim objItem As Object = aryValue.GetValue(aryValue.GetLowerBound(0) + intRow - Row, aryValue.GetLowerBound(1) + intColumn - Column)
                            m_objSheet.GetCell(intRow, intColumn).Value = If(TypeOf objItem Is DBNull, Nothing, objItem)
                        End If
                    Next
                Next
            End Set
        End Property

        ''' <summary>The first cell's value as its number format shows it; "@" shows it as text.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim objValue As Object = FirstCell.Value
                If objValue Is Nothing Then Return ""
                ' Only numbers are formatted, and through VB's Format rather than Excel's format
                ' engine. Dates and other values come back as CStr gives them.
                If FirstCell.NumberFormatLocal <> "@" AndAlso FirstCell.NumberFormatLocal <> "G/通用格式" AndAlso FirstCell.NumberFormatLocal <> "" AndAlso IsNumeric(objValue) AndAlso Not TypeOf objValue Is String Then
                    Return Format(CDec(objValue), FirstCell.NumberFormatLocal)
                End If
                Return CStr(objValue)
            End Get
        End Property

        Public Property NumberFormatLocal As String
            Get
                ' Gives the first cell's format even when the range mixes formats, where Excel
                ' gives Null. HorizontalAlignment below does the same.
                Return FirstCell.NumberFormatLocal
            End Get
            Set(ByVal value As String)
                For Each objCell In EachCell()
                    objCell.NumberFormatLocal = value
                Next
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return FirstCell.HorizontalAlignment
            End Get
            Set(ByVal value As Object)
                For Each objCell In EachCell()
                    objCell.HorizontalAlignment = value
                Next
            End Set
        End Property

        Public ReadOnly Property Comment As Comment
            Get
                Return FirstCell.Comment
            End Get
        End Property

        ''' <summary>As in Excel, a cell that already holds a comment refuses another.</summary>
        Public Function AddComment(ByVal Text As String) As Comment
            If FirstCell.Comment IsNot Nothing Then Throw New InvalidOperationException("The cell already has a comment.")
            FirstCell.Comment = New Comment(m_objSheet.Cells(Row, Column), Text)
            Return FirstCell.Comment
        End Function

        Public Sub [Select]()
            ' Sets only the active cell, to the top-left cell. Unlike Excel, it neither changes
            ' the selection nor fails when the sheet is not the active one.
            m_objSheet.Application.ActiveCell = m_objSheet.Cells(Row, Column)
        End Sub

        ''' <summary>Column widths are not kept in memory, so there is nothing to fit.</summary>
        Public Sub AutoFit()
        End Sub

        Friend Sub DeleteComment()
            FirstCell.Comment = Nothing
        End Sub
    End Class

    Public Class Comment
        Private ReadOnly m_strText As String
        Public ReadOnly Property Parent As Range

        Friend Sub New(ByVal objParent As Range, ByVal strText As String)
            Parent = objParent
            m_strText = strText
        End Sub

        ''' <summary>
        ''' Only reads the text, whereas Excel's Comment.Text also takes optional arguments that
        ''' replace or insert text.
        ''' </summary>
        Public Function Text() As String
            Return m_strText
        End Function

        Public Sub Delete()
            Parent.DeleteComment()
        End Sub
    End Class

    Public Class Comments
        Implements IEnumerable
        Private ReadOnly m_lstComments As List(Of Comment)

        Friend Sub New(ByVal objComments As IEnumerable(Of Comment))
            m_lstComments = objComments.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstComments.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_lstComments.GetEnumerator()
        End Function
    End Class
End Namespace
