' Stand-in for Office's ribbon interfaces (Microsoft.Office.Core) and the VSTO ribbon factory:
' Excel and Office can't be had here.
Namespace Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Tag As String
    End Interface
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonFactory
    End Class
End Namespace
