<Assembly: CollectionBehavior(CollectionBehavior.CollectionPerAssembly)>

''' <summary>
''' Loads the add-in once, as Excel does: one Application, the VSTO factory and ThisAddIn, whose
''' ribbon the tests drive.
''' </summary>
Module AddInHost
    Public ReadOnly Excel As New Microsoft.Office.Interop.Excel.Application()
    Public ReadOnly AddIn As New ThisAddIn(New Microsoft.Office.Tools.Excel.ApplicationFactory(), Excel)
    Public ReadOnly Ribbon As zzRibbon = AddIn.CreateRibbonExtensibilityObject()

    ''' <summary>A ribbon control as Excel passes it to a callback.</summary>
    Public Class RibbonControl
        Implements Microsoft.Office.Core.IRibbonControl
        Public Property Id As String Implements Microsoft.Office.Core.IRibbonControl.Id
        Public Property Tag As String Implements Microsoft.Office.Core.IRibbonControl.Tag
    End Class
End Module
