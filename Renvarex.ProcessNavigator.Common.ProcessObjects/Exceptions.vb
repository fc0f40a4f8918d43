''' <summary>
''' The exceptions the process model throws, and those its callers catch by name.
''' </summary>

''' <summary>
''' A node is part of a circular activity hierarchy: following the drill-downs leads back to it.
''' </summary>
Public Class CircularityException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

''' <summary>
''' Two elements of one page share a unique ID.
''' </summary>
Public Class DuplicateKeyException
    Inherits ApplicationException
End Class

''' <summary>
''' A page of an HTML export could not be written to its target.
''' </summary>
Public Class HTMLTargetCannotBeWrittenToException
    Inherits ApplicationException
End Class

Public Class HTMLTargetNotSpecifiedException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String, ByVal exInner As Exception)
        MyBase.New(strMessage, exInner)
    End Sub
End Class

''' <summary>
''' A general failure of the process model, reported to the user without further detail.
''' </summary>
Public Class RenvarexGeneralException
    Inherits ApplicationException
End Class

Public Class TemplateNotFoundException
    Inherits ApplicationException

    Public Sub New(ByVal strTemplateName As String)
        MyBase.New("The template " & strTemplateName & " cannot be found.")
    End Sub
End Class

Public Class TemplateNotSpecifiedException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("No template has been specified.")
    End Sub
End Class

''' <summary>
''' A new document could not be made from a template because the template is read-only.
''' </summary>
Public Class TemplateReadOnlyException
    Inherits ApplicationException

    Private mstrTemplateName As String

    Public Sub New(ByVal strTemplateName As String)
        MyBase.New("The template " & strTemplateName & " is read-only.")
        mstrTemplateName = strTemplateName
    End Sub

    Public ReadOnly Property TemplateName As String
        Get
            Return mstrTemplateName
        End Get
    End Property
End Class

''' <summary>
''' The document's stencil has no master for the element being dropped. One class per element.
''' </summary>
Public Class ActivityMasterNotFoundException
    Inherits ApplicationException
End Class

Public Class DeliverableMasterNotFoundException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

Public Class NodeMasterNotFoundException
    Inherits ApplicationException
End Class

Public Class FlexilaneMasterNotFoundException
    Inherits ApplicationException
End Class

Public Class HyperlinkCircleMasterNotFoundException
    Inherits ApplicationException
End Class

Public Class LinksPageMasterNotFoundException
    Inherits ApplicationException
End Class

Public Class FeedbackEmailMasterNotFoundException
    Inherits ApplicationException
End Class

''' <summary>
''' The page already holds its one feedback e-mail shape.
''' </summary>
Public Class FeedbackEmailAlreadyExistsException
    Inherits ApplicationException
End Class

Public Class TooManyOffPageConnectorsException
    Inherits ApplicationException

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

''' <summary>
''' A spreadsheet being imported as maps cannot be read. The more specific failures below derive
''' from it, so a caller can skip the one file whatever went wrong in it.
''' </summary>
Public Class ExcelParseException
    Inherits ApplicationException

    Public Sub New(ByVal strExcelFile As String, ByVal strMessage As String)
        MyBase.New(strExcelFile & ": " & strMessage)
    End Sub
End Class

Public Class RequiredExcelPageMissingException
    Inherits ExcelParseException

    Public Sub New(ByVal strExcelFile As String, ByVal strPageName As String)
        MyBase.New(strExcelFile, "The worksheet """ & strPageName & """ is missing.")
    End Sub
End Class

Public Class RequiredExcelColumnMissingException
    Inherits ExcelParseException

    Public Sub New(ByVal strExcelFile As String, ByVal strPageName As String, ByVal strColumnTitle As String)
        MyBase.New(strExcelFile, "The column """ & strColumnTitle & """ is missing from the worksheet """ & strPageName & """.")
    End Sub
End Class

Public Class ExcelEmptyRowException
    Inherits ExcelParseException

    Public Sub New(ByVal strExcelFile As String)
        MyBase.New(strExcelFile, "The first data row of the worksheet is empty.")
    End Sub
End Class

Public Class ExcelDuplicateException
    Inherits ExcelParseException

    Public Sub New(ByVal strExcelFile As String, ByVal strMessage As String)
        MyBase.New(strExcelFile, strMessage)
    End Sub
End Class

Public Class TooManyNonRenvarexShapesException
    Inherits ExcelParseException

    Public Sub New(ByVal strExcelFile As String, ByVal intExported As Integer, ByVal intMaximum As Integer)
        MyBase.New(strExcelFile, "The map holds " & CStr(intExported) & " non-Renvarex shapes, more than the " & CStr(intMaximum) & " allowed.")
    End Sub
End Class
