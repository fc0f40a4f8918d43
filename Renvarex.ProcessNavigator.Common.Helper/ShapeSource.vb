Option Explicit On
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

<ComVisible(False)>
Friend Class ShapeSource

    ' Purpose : To provide a class that selects stencil/master shapes
    '           and verifies that the requested master shapes exist
    '           within the specified stencil.

    Public Sub New(ByVal strStencilName As String, ByVal appvisio As Visio.Application)
        MyBase.New()
        ' The application must be set before StencilName, because the StencilName setter uses
        ' it to find or open the stencil. If it is Nothing, no stencil is opened and
        ' MasterShape throws.
        VisioApplication = appvisio
        StencilName = strStencilName
    End Sub

    Default Public ReadOnly Property MasterShape(ByVal MasterName As String) As Visio.Master
        Get
            ' IF THERE NO STENCIL REJECT
            If mstnObj Is Nothing Then
                Throw New ApplicationException("The stencil " & StencilName & " cannot be accessed.")
            End If


            ' GET THE MASTER SHAPE IF IT EXISTS
            Try
                MasterShape = mstnObj.Masters.Item(MasterName)
            Catch ex As COMException
                Select Case ex.ErrorCode
                    ' For these two COM error codes the master is reported as Nothing instead
                    ' of raising an error; any other error propagates.
                    Case &H86DB089B, &H86DB0904
                        MasterShape = Nothing
                    Case Else
                        Throw ex
                End Select
            Catch ex As Exception
                Throw ex
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Closes the stencil only when this instance opened it.
    ''' </summary>
    Public Sub CleanUp()

        ' close the document if we've opened it
        If mblnStencilOpened Then
            CloseStencil()
        End If
    End Sub

    ''' <summary>
    ''' Errors while closing or releasing are ignored, so cleanup never throws.
    ''' </summary>
    Private Sub CloseStencil()
        Try
            mstnObj.Close()
            Call VisioSupport.NullAndRelease(mstnObj)
        Catch
        End Try
    End Sub

    Private Sub Class_Terminate_Renamed()
        CleanUp()
    End Sub

    Private mstrStencilName As String

    Private Property StencilName() As String
        Get
            Return mstrStencilName
        End Get
        Set(ByVal value As String)
            ' DETERMINE IF WE NEED TO OPEN A NEW STENCIL
            If mstrStencilName <> value Then
                ' IF IS CURRENTLY AN OPEN STENCIL...
                If Not mstnObj Is Nothing Then
                    ' IF IT WAS OPENED BY THIS CLASS...
                    If mblnStencilOpened Then
                        CloseStencil()
                        mblnStencilOpened = False
                    End If
                    mstnObj = Nothing
                End If

                ' IF VISIO IS RUNNING...
                If Not VisioApplication Is Nothing Then
                    ' IF THE STENCIL IS LOADED...
                    If VisioSupport.StencilIsOpen(value, VisioApplication) Then
                        ' A stencil already open in Visio is reused and not marked as opened
                        ' here, so CleanUp leaves it open.
                        mstnObj = VisioApplication.Documents.Item(value)
                    Else
                        mstnObj = VisioApplication.Documents.Add(value) ' OPEN THE NEW STENCIL
                        mblnStencilOpened = True
                    End If
                End If
            End If
            mstrStencilName = value
        End Set
    End Property

    'holds whether or not this class opened the current stencil
    Private mblnStencilOpened As Boolean

    'holds the current stencil
    Private mstnObj As Visio.Document

    'holds a reference to the Visio Application object
    Private mappVisioApplication As Visio.Application
    Private Property VisioApplication() As Visio.Application
        Get
            VisioApplication = mappVisioApplication
        End Get
        Set(ByVal value As Visio.Application)
            mappVisioApplication = value
        End Set
    End Property


#Region " MISC VISIO FUNCTIONS "


    ''' <summary>
    ''' Returns Nothing when no docked stencil matches; the first match wins.
    ''' </summary>
    Private Function GetDockedStencil(ByRef strStencil As String, ByRef appvisio As Visio.Application) As Visio.Document
        ' Purpose : Checks whether or not the specified stencil is a
        '           docked stencil.  If it is open or if it is a docked stencil
        '           it will return the stencil.
        '           Note that it handles both loaded and docked stencils.
        '
        ' PARAMETERS
        '   strStencil          Name of stencil file to open or check for
        '                       if loaded.
        '   appvisio            Application object to check for loaded stencil.
        '
        '                       The requested stencil if it is in the docked
        '                       stencil group.
        Dim strDocFileName As String
        Dim strDocFullName As String
        Dim idx As Short
        Dim strStencils() As String = Nothing
        Dim docStencil As Visio.Document = Nothing
        Dim found As Boolean = False
        Dim intOpenFlags As Integer
        Dim fNameToCompare As String
        Dim vwnd As Visio.Window

        vwnd = VisioSupport.GetDrawingWindow(appvisio)
        ' DockedStencils fills strStencils by reference with the paths of the docked stencils.
        vwnd.DockedStencils(strStencils)

        'cycle through the Docked Stencils to try to find the specified stencil
        For idx = CShort(LBound(strStencils)) To CShort(UBound(strStencils))
            strDocFileName = FileSupport.GetFileName(strStencils(idx))
            strDocFullName = strStencils(idx)
            'compare as the name was or the full path was passed in to our function
            If InStr(1, strStencil, ":\", CompareMethod.Text) > 0 Or InStr(1, strStencil, "//", CompareMethod.Text) > 0 Then
                fNameToCompare = strDocFullName
            Else
                fNameToCompare = strDocFileName
            End If
            If LCase(fNameToCompare) = LCase(strStencil) Then
                'try to open the stencil if it isn't present
                If Not VisioSupport.DocumentIsOpen(strDocFullName, appvisio) Then
                    ' Opens the stencil as a read-only copy that is not listed among Visio's
                    ' open documents.
                    intOpenFlags = Visio.VisOpenSaveArgs.visOpenCopy + Visio.VisOpenSaveArgs.visOpenRO + Visio.VisOpenSaveArgs.visOpenDontList
                    docStencil = appvisio.Documents.OpenEx(strDocFullName, CShort(intOpenFlags))
                Else
                    docStencil = appvisio.Documents.Item(strStencil)
                End If

                found = True
                Exit For
            End If
        Next idx
        Return docStencil
    End Function


#End Region

End Class
