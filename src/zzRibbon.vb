' Supplies Office with this add-in's custom ribbon XML, read from an embedded resource, and stores
' the ribbon handle when it loads. It also serves the ribbon's button clicks and icons: images are
' chosen by each control's Tag.
Imports System.Drawing
Imports Microsoft.Office.Core
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices

<ComVisible(True)> _
Public Class zzRibbon
    Implements IRibbonExtensibility

    ''' <summary>
    ''' Holds the handle Office passes to Ribbon_Load; it stays Nothing until that callback runs.
    ''' </summary>
    Private ribbon As IRibbonUI

    Public Sub New()
    End Sub

    #Region "IRibbonExtensibility Members"

    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Dim thisAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' The lookup uses this exact manifest name; if no resource matches, Nothing is returned
        ' and no custom UI is supplied.
        Dim resourceReader As Stream = thisAssembly.GetManifestResourceStream("GMExcelAddIn.zzRibbon.xml")
        If IsNothing(resourceReader) Then
            Return Nothing
        Else
            ' Rewinds the stream so ReadToEnd returns the whole XML.
            resourceReader.Position = 0
            Using sr As New StreamReader(resourceReader)
                Return sr.ReadToEnd()
            End Using
        End If

    End Function

    #End Region

    #Region "Ribbon Callbacks"
    'Create callback methods here. For more information about adding callback methods, visit http://go.microsoft.com/fwlink/?LinkID=271226

    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)
        ribbon = ribbonUI
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Unlike GetCustomUI, matches names with an ordinal, case-insensitive comparison, reads the
    ''' first match and returns Nothing if none matches.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim thisAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim resourceNames As String() = thisAssembly.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As StreamReader = New StreamReader(thisAssembly.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next

        Return Nothing
    End Function

    Public Sub btnUpdateComment_OnAction(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Each click creates a new form instance, and Show opens it modelessly.
        Dim f As New frmMain1
        LoadFromComment = LoadComment()
        f.Show()
    End Sub
    Public Sub btnRefreshSheet_OnAction(ByVal control As Microsoft.Office.Core.IRibbonControl)
        RefreshData("")
    End Sub

    Public Function GetImage(ByVal control As Microsoft.Office.Core.IRibbonControl) As System.Drawing.Bitmap
        ' A Tag of "Refresh" or "Edit" gets a new Bitmap copied from its resource icon; any other
        ' tag falls through to Nothing.
        Select Case control.Tag
            Case "Refresh"
                Return New Bitmap(My.Resources.icon_refresh)
            Case "Edit"
                Return New Bitmap(My.Resources.icon_edit)
        End Select
        Return Nothing
    End Function
#End Region

End Class
