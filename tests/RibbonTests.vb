Imports System.Xml.Linq

''' <summary>
''' Checks that the ribbon markup loads and that each callback it names exists on zzRibbon.
''' </summary>
Public Class RibbonTests
    <Fact>
    Public Sub J1_AddInLoadsItsRibbonWithButtonsAndImages()
        ' Names are matched by LocalName, so the markup's namespace does not matter.
        Dim xml As XElement = XElement.Parse(Ribbon.GetCustomUI("Microsoft.Excel.Workbook"))
        Dim buttons = xml.Descendants().Where(Function(x) x.Name.LocalName = "button").ToList()
        Assert.Equal({"btnUpdateComment", "btnRefreshSheet"}, buttons.Select(Function(b) b.@id))
        ' Every callback that the markup names is a method of zzRibbon.
        Dim callbacks = xml.DescendantsAndSelf().SelectMany(Function(x) x.Attributes()).Where(Function(a) a.Name.LocalName.StartsWith("on") OrElse a.Name.LocalName.StartsWith("get")).Select(Function(a) a.Value).ToList()
        Assert.Contains("Ribbon_Load", callbacks)
        For Each strName In callbacks
            Assert.NotNull(GetType(zzRibbon).GetMethod(strName))
        Next
        Ribbon.Ribbon_Load(Nothing)
        For Each b In buttons
            Assert.NotNull(Ribbon.GetImage(New RibbonControl With {.Id = b.@id, .Tag = b.@tag}))
        Next
        Assert.Equal({"Edit", "Refresh"}, buttons.Select(Function(b) b.@tag))
        ' A control with an unknown id and tag gets Nothing rather than an image.
        Assert.Null(Ribbon.GetImage(New RibbonControl With {.Id = "x", .Tag = "edit"}))
    End Sub
End Class
