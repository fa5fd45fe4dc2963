' Stand-in for Excel as the add-in's host program: it loads the add-in, shows the buttons of its
' ribbon markup and calls their callbacks by name, and shows the in-memory workbook.
Imports System.Xml.Linq
Imports Microsoft.Office.Interop.Excel

Module Program
    <STAThread>
    Sub Main()
        System.Windows.Forms.Application.Run(New HostForm())
    End Sub
End Module

Public Class HostForm
    Inherits Form

    Private Class RibbonUI
        Implements Microsoft.Office.Core.IRibbonUI
    End Class

    Private Class RibbonControl
        Implements Microsoft.Office.Core.IRibbonControl
        Public Property Id As String Implements Microsoft.Office.Core.IRibbonControl.Id
        Public Property Tag As String Implements Microsoft.Office.Core.IRibbonControl.Tag
    End Class

    Private ReadOnly m_objExcel As New Microsoft.Office.Interop.Excel.Application()
    Private ReadOnly m_objRibbon As Microsoft.Office.Core.IRibbonExtensibility
    Private ReadOnly cboSheets As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Name"}
    Private ReadOnly grdSheet As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersWidth = 60}
    Private ReadOnly txtComments As New TextBox With {.Dock = DockStyle.Bottom, .Multiline = True, .ReadOnly = True, .Height = 100, .ScrollBars = ScrollBars.Vertical}

    Public Sub New()
        Text = "Excel (stand-in)"
        Size = New Size(900, 600)
        Dim objAddIn As New GMExcelAddIn.ThisAddIn(New Microsoft.Office.Tools.Excel.ApplicationFactory(), m_objExcel)
        m_objRibbon = objAddIn.CreateRibbonExtensibilityObject()
        Dim pnlRibbon As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        Dim xmlUI As XElement = XElement.Parse(m_objRibbon.GetCustomUI("Microsoft.Excel.Workbook"))
        ' The IRibbonUI handed to onLoad has no members here, unlike Office's. So Invalidate can't
        ' be called, and each getImage callback runs only once, when its button is built.
        If xmlUI.@onLoad IsNot Nothing Then Callback(xmlUI.@onLoad, New RibbonUI())
        ' Only button elements become controls. Tabs, groups, other control types and static
        ' images are left out, where Office shows them all.
        For Each xmlButton In xmlUI.Descendants().Where(Function(x) x.Name.LocalName = "button")
            Dim objControl As New RibbonControl With {.Id = xmlButton.@id, .Tag = xmlButton.@tag}
            Dim btn As New Button With {.Text = xmlButton.@label, .AutoSize = True, .TextImageRelation = TextImageRelation.ImageAboveText}
            If xmlButton.@getImage IsNot Nothing Then btn.Image = Callback(xmlButton.@getImage, objControl)
            Dim strAction As String = xmlButton.@onAction
            AddHandler btn.Click, Sub() Callback(strAction, objControl)
            pnlRibbon.Controls.Add(btn)
        Next
        Controls.Add(grdSheet)
        Controls.Add(txtComments)
        Controls.Add(cboSheets)
        Controls.Add(pnlRibbon)
        AddHandler cboSheets.SelectionChangeCommitted, Sub()
                                                           m_objExcel.ActiveSheet = cboSheets.SelectedItem
                                                           ShowWorkbook()
                                                       End Sub
        ' The add-in writes while its own forms are in front, so the sheet is shown anew each time
        ' the user comes back here.
        AddHandler Activated, Sub() ShowWorkbook()
        ShowWorkbook()
    End Sub

    Private Function Callback(ByVal strName As String, ByVal objArgument As Object) As Object
        Return m_objRibbon.GetType().GetMethod(strName).Invoke(m_objRibbon, {objArgument})
    End Function

    Private Shared Function ColumnName(ByVal intColumn As Integer) As String
        Return If(intColumn > 26, ColumnName((intColumn - 1) \ 26), "") & Chr(65 + (intColumn - 1) Mod 26)
    End Function

    ''' <summary>The sheets by name, and the active one's cells as their number formats show them.</summary>
    Private Sub ShowWorkbook()
        cboSheets.Items.Clear()
        For Each objSheet As Worksheet In m_objExcel.Worksheets
            cboSheets.Items.Add(objSheet)
        Next
        cboSheets.SelectedItem = m_objExcel.ActiveSheet
        Dim objActive As Worksheet = m_objExcel.ActiveSheet
        Dim aryUsed As Array = TryCast(objActive.UsedRange.Value, Array)
        grdSheet.Rows.Clear()
        grdSheet.Columns.Clear()
        For intColumn As Integer = 1 To If(aryUsed Is Nothing, 1, aryUsed.GetLength(1))
            grdSheet.Columns.Add(ColumnName(intColumn), ColumnName(intColumn))
        Next
        Dim lstComments As New List(Of String)
        For intRow As Integer = 1 To If(aryUsed Is Nothing, 1, aryUsed.GetLength(0))
            Dim objRow As DataGridViewRow = grdSheet.Rows(grdSheet.Rows.Add())
            objRow.HeaderCell.Value = intRow.ToString()
            For intColumn As Integer = 1 To grdSheet.Columns.Count
                Dim objCell As Range = objActive.Cells(intRow, intColumn)
                Dim objGridCell As DataGridViewCell = objRow.Cells(intColumn - 1)
                objGridCell.Value = objCell.Text
                If objCell.HorizontalAlignment = XlHAlign.xlHAlignRight Then objGridCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                If objCell.Comment IsNot Nothing Then
                    objGridCell.Style.BackColor = Color.LightYellow
                    objGridCell.ToolTipText = objCell.Comment.Text()
                    lstComments.Add(ColumnName(intColumn) & intRow & "：" & objCell.Comment.Text())
                End If
            Next
        Next
        txtComments.Text = "註解（黃色儲存格）" & vbCrLf & String.Join(vbCrLf, lstComments)
    End Sub
End Class
