' Stand-in for the VSTO runtime's Excel host items (Microsoft.Office.Tools.Excel): Excel and VSTO
' can't be had here.
Namespace Microsoft.Office.Tools.Excel
    ''' <summary>The host item over an interop sheet; it hands every call on to that sheet.</summary>
    Public Class Worksheet
        Private ReadOnly m_objSheet As Interop.Excel.Worksheet

        Friend Sub New(ByVal objSheet As Interop.Excel.Worksheet)
            m_objSheet = objSheet
        End Sub

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Interop.Excel.Range
            Get
                Return m_objSheet.Cells(RowIndex, ColumnIndex)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Interop.Excel.Range, ByVal Cell2 As Interop.Excel.Range) As Interop.Excel.Range
            Get
                Return m_objSheet.Range(Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property Comments As Interop.Excel.Comments
            Get
                Return m_objSheet.Comments
            End Get
        End Property

        Public ReadOnly Property Columns As Interop.Excel.Range
            Get
                ' Gives the used range, because the interop Worksheet's Columns here does. Excel's
                ' host item gives every column of the sheet.
                Return m_objSheet.Columns
            End Get
        End Property

        Public ReadOnly Property Application As Interop.Excel.Application
            Get
                Return m_objSheet.Application
            End Get
        End Property
    End Class

    Public Class ApplicationFactory
        Public Function GetVstoObject(ByVal worksheet As Interop.Excel.Worksheet) As Worksheet
            Return New Worksheet(worksheet)
        End Function

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory()
        End Function
    End Class
End Namespace
