Imports System.Text
Imports Microsoft.Office.Interop
Imports Renvarex.DataAccess.VisioFileInterface
Imports Renvarex.ProcessNavigator.Common.Helper

Namespace VisioInterface
  Public NotInheritable Class VisioAPISolutionXmlFileInterface
    Inherits SolutionXmlFileInterface
    Private _document As Visio.Document

    ''' <summary>
    ''' Reads the "Process Navigator" solution XML from the live document, escapes it, loads it with
    ''' whitespace kept, and sets the namespace manager and root SolutionXML element before
    ''' Initialise runs.
    ''' </summary>
    Public Sub New(document As Visio.Document)
      MyBase.New(document.FullName)
      _document = document
      Dim visioAPISolutionXMLDoc As New Xml.XmlDocument
      visioAPISolutionXMLDoc.PreserveWhitespace = True
      ' Character &HE is not allowed in XML 1.0, so LoadXml would throw on it; it is swapped for a
      ' character reference first.
      visioAPISolutionXMLDoc.LoadXml(MakeShiftEnterHTMLSafe(document.SolutionXMLElement("Process Navigator")))
      Me.SolutionXmlNamespaceManager = GetNamespaceManager(visioAPISolutionXMLDoc, "visio")
      Me.SolutionXmlElement = CType(
      visioAPISolutionXMLDoc.SelectSingleNode(
        _
          ' Expands to /visio:SolutionXML[@visio:Name='Process Navigator'].
          String.Format("/{0}:SolutionXML[@{0}:Name='{1}']", "visio", "Process Navigator"),
        Me.SolutionXmlNamespaceManager), Xml.XmlElement)
      Initialise()
      visioAPISolutionXMLDoc = Nothing
    End Sub

    ''' <summary>
    ''' Replaces every &amp;HE character with the text "&amp;#xE00E;"; input without one comes back
    ''' unchanged, and an empty string gives an empty string.
    ''' </summary>
    Friend Function MakeShiftEnterHTMLSafe(ByVal strInput As String) As String
      Dim tmpString As New StringBuilder(strInput)
      tmpString.Replace(Convert.ToChar(&HE).ToString, "&#xE00E;")
      Return tmpString.ToString
    End Function

    ''' <summary>
    ''' Overwrites the document's solution XML by wrapping the trVDX output of SolutionXML2 in a
    ''' SolutionXML element named 'Process Navigator'.
    ''' </summary>
    Public Sub UpdateSolutionXML(documentBase As DocumentBase)
      _document.SolutionXMLElement("Process Navigator") =
        _
          "<SolutionXML Name = '" & "Process Navigator" & "'>" &
          documentBase.SolutionXML2(ProcessNavigatorConstants.enumSolutionXMLSaveType.trVDX) & "</SolutionXML>"
    End Sub
  End Class
End Namespace
