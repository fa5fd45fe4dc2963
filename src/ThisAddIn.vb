''' <summary>
''' The add-in's start class, the one Excel calls: it holds Excel's Application and hands Excel the
''' ribbon.
''' </summary>
Public Class ThisAddIn
    Friend ReadOnly Application As Microsoft.Office.Interop.Excel.Application

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal application As Microsoft.Office.Interop.Excel.Application)
        Me.Application = application
        Globals.Factory = factory
        Globals.ThisAddIn = Me
    End Sub

    Public Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New zzRibbon()
    End Function
End Class

''' <summary>The add-in has no designer ribbons, so the collection holds none.</summary>
Friend NotInheritable Class ThisRibbonCollection
    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
    End Sub
End Class
