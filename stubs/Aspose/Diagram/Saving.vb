' Stand-in for Aspose.Diagram.Saving (Aspose is paid and not served): the options that ask
' Diagram.Save for an SVG picture of one page.
Namespace Saving

    Public Class SaveOptions
    End Class

    Public Class SVGSaveOptions
        Inherits SaveOptions

        ''' <summary>The page to export, from 0.</summary>
        Public Property PageIndex As Integer

        ''' <summary>Accepted; the plain picture has no raster parts.</summary>
        Public Property Quality As Integer = 80
    End Class

End Namespace
