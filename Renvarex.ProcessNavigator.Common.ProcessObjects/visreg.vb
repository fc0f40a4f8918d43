Imports System
Imports System.Windows.Forms.Application
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Renvarex.ProcessNavigator.Common.Helper


''' <summary>
''' Module to support interoperation with Visio
''' </summary>
''' <remarks></remarks>
Friend Module visreg
  ''' <summary>
  ''' Late-bound Visio application shared by every function in the module; members are resolved at
  ''' run time and it is Nothing once released.
  ''' </summary>
  Public g_appVisio

  ''' <summary>
  ''' Action codes for VisWindowHandle: 1 reads the stored handle, 2 replaces it.
  ''' </summary>
  Private Const REG_GET_HWND As Short = 1  'Get the current hwnd
  Private Const REG_SET_HWND As Short = 2  'Set the current hwnd

  ''' <summary>
  ''' Status codes returned by the vao functions.
  ''' </summary>
  Public Const visDiffInst As Short = 1
  Public Const visGet As Short = 2
  Public Const visCreate As Short = 3
  Public Const visVisioQuit As Short = 4
  Public Const visError As Short = 5
  Public Const visRegistered As Short = 6
  Public Const visOK As Short = 7
  Public Const visUserDeclined As Short = 8
  Public Const visNoVisio As Short = 9

  ''' <summary>
  ''' A stored handle of 0 means no instance is registered.
  ''' </summary>
  Private Function GetHWND() As Integer
    VisWindowHandle(REG_GET_HWND, GetHWND)
  End Function

  ''' <summary>
  ''' The Boolean comparison is converted to Short, so True becomes -1 and False 0; callers test it
  ''' as a truth value.
  ''' </summary>
  Private Function Registered() As Short
    Registered = GetHWND() <> 0
  End Function

  Private Sub SetHWND(iNewHWND As Integer)
    VisWindowHandle(REG_SET_HWND, iNewHWND)
  End Sub


  ''' <summary>
  ''' A CreateObject failure is reported and swallowed; the result then rests only on whether
  ''' g_appVisio holds a value, which may be one left by an earlier call.
  ''' </summary>
  Public Function vaoCreateGIO() As Boolean
    vaoCreateGIO = False

    gProcessModel.EventProgress.RaiseDisplayProgressMessage("Call to Visio.Application CreateObject in vaoCreateGIO", 3)
    Try
      g_appVisio = CreateObject("visio.application", "")

    Catch ex As Exception
      gProcessModel.EventProgress.RaiseDisplayProgressMessage("Call failed", 3)
      gProcessModel.EventProgress.RaiseUnanticipatedException("Call to CreateObject fail", ex)

    End Try

    If Not g_appVisio Is Nothing Then
      vaoCreateGIO = True
    Else
      gProcessModel.EventProgress.RaiseDisplayProgressMessage("vaoCreateGIO failed, g_appVisio is Nothing", 3)
    End If
  End Function

  ''' <summary>
  ''' Returns Short -1 when an instance is attached, otherwise 0.
  ''' </summary>
  Public Function vaoGetGIO() As Short
    On Error GoTo Errhand
    g_appVisio = GetObject(, "visio.application")
    If Not (g_appVisio Is Nothing) Then
      vaoGetGIO = True
    End If
    Exit Function
' Falls back to ActiveObject, then Resume Next continues after the failing statement, at the
' Nothing check.
Errhand:
    ' Mono has no running object table for GetObject: the in-process Visio stand-in keeps its running instance.
    g_appVisio = Microsoft.Office.Interop.Visio.Application.ActiveObject
    Resume Next
  End Function

  ''' <summary>
  ''' Re-registers when the stored registration points at an instance that no longer answers; only
  ''' visOK or visError is returned.
  ''' </summary>
  Public Function vaoGetObject() As Short
    vaoGetObject = visOK

    If Registered() Then
      If Not vaoIsGIOValid() Then
        vaoUnRegisterGIO()
        If vaoRegisterGIO(True, True) = visError Then
          vaoGetObject = visError
        End If
      End If
    Else
      If (vaoRegisterGIO(True, True) = visError) Then
        vaoGetObject = visError
      End If
    End If
  End Function

  ''' <summary>
  ''' Tries attaching first, and tries creating only if that gave no visGet; it returns
  ''' visRegistered, visGet, visCreate or visError and stores no handle.
  ''' </summary>
  Public Function vaoGetVisio(ByRef bGet As Short, ByRef bCreate As Short) As Short
    If Registered() Then
      vaoGetVisio = visRegistered
    Else
      vaoGetVisio = visError
      If bGet Then
        If vaoGetGIO() Then vaoGetVisio = visGet
      End If

      ' Bitwise And on Shorts: with bCreate True (-1) the result is nonzero exactly when the
      ' attach did not give visGet.
      If (bCreate And Not vaoGetVisio = visGet) Then
        If vaoCreateGIO() Then vaoGetVisio = visCreate
      End If
    End If
  End Function

  ''' <summary>
  ''' Probes the instance on a worker thread by reading Documents.Count, so a hung Visio cannot
  ''' block the caller; it returns False when g_appVisio is Nothing or the probe throws.
  ''' </summary>
  Public Function vaoIsGIOValid() As Boolean

    Try
      vaoIsGIOValid = False
      If Not g_appVisio Is Nothing Then
        Dim objectChecked As Boolean = False

        Dim t As New Thread(Sub()
                              Try
                                Dim lngDocumentCount As Short = g_appVisio.Documents.Count
                                objectChecked = True
                              Catch ex As Exception
                                objectChecked = False
                              End Try
                            End Sub)
        t.Start()
        ' If the probe runs past 5 * 1000 = 5000 ms, every process named "Visio" is killed and
        ' False is returned.
        If t.Join(5 * 1000) Then
          Return objectChecked
        Else
          For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName("Visio")
            p.Kill()
          Next
        End If
        Return False
      End If
    Catch ex As Exception
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Same attach-then-create order as vaoGetVisio, but the window handle of any held instance is
  ''' stored, and that makes later Registered() calls true.
  ''' </summary>
  Public Function vaoRegisterGIO(ByRef bUseExisting As Short, ByRef bCreate As Short) As Short
    If Registered() Then
      vaoRegisterGIO = visRegistered
    Else
      vaoRegisterGIO = visError
      If bUseExisting Then
        If vaoGetGIO() Then vaoRegisterGIO = visGet
      End If

      If (bCreate And Not vaoRegisterGIO = visGet) Then
        If vaoCreateGIO() Then vaoRegisterGIO = visCreate
      End If

      If g_appVisio Is Nothing Then
        Exit Function
      Else
        SetHWND(g_appVisio.WindowHandle)
      End If
    End If
  End Function

  ''' <summary>
  ''' Clears only the reference; the stored handle stays, while vaoUnRegisterGIO clears both.
  ''' </summary>
  Public Sub vaoReleaseGIO()
    g_appVisio = Nothing
  End Sub

  ''' <summary>
  ''' Acts only when a handle is registered but no reference is held: it reattaches and compares
  ''' window handles, so a match gives visOK, another instance gives visDiffInst with the
  ''' registration kept, and no instance gives visVisioQuit with it cleared.
  ''' </summary>
  Public Function vaoReSetGIO() As Short

    vaoReSetGIO = visError

    ' Not Registered() is a bitwise Not on Short, so -1 becomes 0 and 0 becomes -1.
    If (Not Registered() Or Not (g_appVisio) Is Nothing) Then
      'Nothing to do here.
    Else
      If vaoGetGIO() Then
        If g_appVisio.WindowHandle = GetHWND() Then
          vaoReSetGIO = visOK
        Else
          vaoReleaseGIO()
          vaoReSetGIO = visDiffInst
        End If
      Else
        vaoReSetGIO = visVisioQuit
        vaoUnRegisterGIO()
      End If
    End If
  End Function

  Public Sub vaoUnRegisterGIO()
    SetHWND(0)
    vaoReleaseGIO()
  End Sub

  ''' <summary>
  ''' The handle lives in a Static local that starts at 0 and lasts for the whole process; any other
  ''' action code leaves iArg unchanged.
  ''' </summary>
  Private Sub VisWindowHandle(ByVal iAction As Short, ByRef iArg As Integer)
    Static sDefault As Integer
    Select Case iAction
      Case REG_GET_HWND
        iArg = sDefault
      Case REG_SET_HWND
        sDefault = iArg
    End Select
  End Sub

  ''' <summary>
  ''' Drops a stale registration, then tries to attach without creating; if that fails it either
  ''' asks the user before creating or reports szMessage and returns visNoVisio.
  ''' </summary>
  Public Function vaoGetWithMsgBox(ByRef bLetCreate As Boolean, ByRef szMessage As String, ByRef szMsgTitle As String, ByRef szErrorTitle As String, ByRef szCantCreateVisio As String) As Short
    Dim userChoice As Short
    vaoGetWithMsgBox = visOK

    If Registered() AndAlso Not vaoIsGIOValid() Then
      vaoUnRegisterGIO()
    End If

    ' A second argument of 0 turns off creation, so this call only attaches.
    Select Case vaoRegisterGIO(True, 0)
      Case visGet, visRegistered
        vaoGetWithMsgBox = visOK
      Case Else
        If bLetCreate Then
          ' Cancel returns visUserDeclined without trying to create Visio.
          userChoice = CType(MsgBox(szMessage, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, szMsgTitle), MsgBoxResult)
          If Not userChoice = MsgBoxResult.Ok Then
            vaoGetWithMsgBox = visUserDeclined
            Exit Function
          Else
            ' Only visCreate counts as success here; any other result reports szCantCreateVisio
            ' and returns visError.
            Select Case vaoRegisterGIO(True, True)
              Case visCreate
              Case Else
                vaoGetWithMsgBox = visError
                gProcessModel.EventProgress.ReportEvent(szCantCreateVisio, ProcessNavigatorConstants.enumMessageType.trException)
                Exit Function
            End Select
          End If
        Else
          gProcessModel.EventProgress.ReportEvent(szMessage, ProcessNavigatorConstants.enumMessageType.trException)
          vaoGetWithMsgBox = visNoVisio
          Exit Function
        End If
        vaoGetWithMsgBox = visOK
    End Select
  End Function

End Module
