Imports Renvarex.DataAccess.Exceptions.Diagram
Namespace Entities.Diagram
''' <summary>
''' Abstract diagram document. CreateInstance picks the implementation from the argument type.
''' </summary>
Public MustInherit Class Document
    Implements IDisposable

    Public MustOverride ReadOnly Property TimeSaved As Date
    Public MustOverride ReadOnly Property FullName As String
    Public MustOverride ReadOnly Property Name As String
    Public MustOverride ReadOnly Property Path As String
    Public MustOverride Property Saved As Boolean
    Public MustOverride Sub Save()
    Public MustOverride Sub SaveAs(fileName As String)
    Default Public MustOverride ReadOnly Property SolutionXMLElementExists(elementName As String) As Boolean
    Public MustOverride Property SolutionXMLElement(elementName As String) As String
    Public MustOverride ReadOnly Property Pages As Pages

    ''' <summary>
    ''' A COM object whose type name is one of the three listed wraps a running Visio document. A
    ''' String is treated as a file path and opened with Aspose. Anything else throws
    ''' ArgumentException.
    ''' </summary>
    Public Shared Function CreateInstance(value As Object) As Document
        Dim typeNamesToCheck = New String() {"Document", "DocumentClass", "IVDocument"}
        ' A Visio document held in this process (not through COM) is taken as well.
        If (Runtime.InteropServices.Marshal.IsComObject(value) OrElse TypeOf value Is Microsoft.Office.Interop.Visio.Document) AndAlso typeNamesToCheck.Contains(TypeName(value)) Then
            Return New Renvarex.DataAccess.Diagram.Implementations.VisioDocument(CType(value, Microsoft.Office.Interop.Visio.Document))
        ElseIf value.[GetType]() Is GetType(String) Then
            Return New Renvarex.DataAccess.Diagram.Implementations.AsposeDocument(CType(value, String))
        Else
            Throw New ArgumentException($"{TypeName(value)} is not a valid type for Document.CreateInstance.")
        End If
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Subclasses release managed state here. It runs at most once, and only through an explicit
    ''' Dispose, because there is no finalizer.
    ''' </summary>
    Protected Overridable Sub DisposeManaged()
    End Sub
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then DisposeManaged()
        End If
        ' Set even when disposing is False, so a later Dispose(True) will not run DisposeManaged.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

End Class
End Namespace
