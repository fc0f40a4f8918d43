' Exposes an image's Transparency as a read-only cell, the only image column this class accepts.
' The value falls back from the shape's image to the master image, then to 0, and is formatted
' with two decimals. Writes are ignored. Shared helpers recognise image-section cell names and map
' Transparency to its column index.
Option Strict On
Namespace Diagram.Implementations
Friend NotInheritable Class AsposeImageCell
    Inherits AsposeCell

    Private _image As Aspose.Diagram.Image
    Private _masterImage As Aspose.Diagram.Image

    Friend Sub New(image As Aspose.Diagram.Image, column As Entities.Diagram.CellIndices, masterImage As Aspose.Diagram.Image)
        MyBase.New(column)
        ' The base constructor runs first, then any column other than CustPropsInvis is rejected,
        ' so every instance reads Transparency.
        If column = Entities.Diagram.CellIndices.CustPropsInvis Then
            _image = image
            _masterImage = masterImage
        Else
            Throw New ArgumentOutOfRangeException("column", column, "Transparency is currently the only Image column supported.")
        End If
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Transparency"
        End Get
    End Property

    Public Overrides ReadOnly Property RowName As String
        Get
            Return Nothing
        End Get
    End Property

    Protected Overrides ReadOnly Property CellValue As String
        Get
            Dim transparencyValue As Double = _image.Transparency.Value
            ' Double.MinValue is treated as unset: instance unset and master 0.25 gives "0.25";
            ' both unset gives "0.00", with the current culture's decimal separator.
            If transparencyValue = Double.MinValue AndAlso _masterImage IsNot Nothing Then transparencyValue = _masterImage.Transparency.Value
            If transparencyValue = Double.MinValue Then transparencyValue = 0
            Return transparencyValue.ToString("F2")
        End Get
    End Property

    ''' <summary>
    ''' Writes are silently ignored.
    ''' </summary>
    Protected Overrides Sub UpdateValue(value As String)
        ' Currently not writable.
    End Sub

    Protected Overrides ReadOnly Property DefaultUnit As Aspose.Diagram.MeasureConst
        Get
            Return CType(33, Aspose.Diagram.MeasureConst)
        End Get
    End Property

    Protected Overrides ReadOnly Property IsValueCell As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property Ufe As Aspose.Diagram.UnitFormulaErr
        Get
            Return _image.Transparency.Ufe
        End Get
    End Property

    Public Overrides ReadOnly Property Row As Short
        Get
            Return Entities.Diagram.RowIndices.RowImage
        End Get
    End Property

    Public Shared Function IsImageSectionCell(name As String) As Boolean
        ' Matches seven image names case-insensitively, but GetCellIndexForName maps only
        ' transparency; a Nothing name throws on ToLower.
        Return { _
            "contrast" _
            , "gamma" _
            , "sharpen" _
            , "brightness" _
            , "blur" _
            , "denoise" _
            , "transparency" _
            }.Contains(name.ToLower())
    End Function

    Public Shared Function GetCellIndexForName(name As String) As Entities.Diagram.CellIndices?
        If String.Compare(name, "Transparency", True) = 0 Then
            Return Entities.Diagram.CellIndices.CustPropsInvis
        End If
        ' Every other name, including image names such as Contrast, gives Nothing.
        Return Nothing
    End Function

End Class

End Namespace
