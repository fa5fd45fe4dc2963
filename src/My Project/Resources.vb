Namespace My.Resources
    ''' <summary>The add-in's images, embedded beside the ribbon markup.</summary>
    Friend Module Resources
        Friend ReadOnly Property icon_edit() As System.Drawing.Bitmap
            Get
                ' Each read builds a new Bitmap from the embedded PNG, so every caller gets its
                ' own object. A resource name missing from the assembly gives a null stream, and
                ' the Bitmap constructor then throws.
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("GMExcelAddIn.icon_edit.png"))
            End Get
        End Property

        Friend ReadOnly Property icon_refresh() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("GMExcelAddIn.icon_refresh.png"))
            End Get
        End Property
    End Module
End Namespace
