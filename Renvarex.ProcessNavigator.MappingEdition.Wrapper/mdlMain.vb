' Holds state shared by the whole wrapper: the process model, the progress/event reporter and the
' popup counter used by the planning chart sink. It also contains resource helpers, a connection
' check on Visio shapes, and the registration gate that the entry points call. Resource keys are a
' prefix plus the numeric ID. CheckRegistration remembers the first success for the rest of the
' session, and on failure closes the current map.
Option Explicit On
Option Strict On

Imports Renvarex.ProcessNavigator.Common.ProcessObjects

Module mdlMain

    Friend gProcessModel As ProcessModel  'The solution's ProcessModel
    Friend gobjEventProgress As clsMEWrapperEventProgress
    ''' <summary>
    ''' A count of pending shape additions. clsPlanningChartEventSink.pagObj_ShapeAdded lowers it by
    ''' one for each PN shape it adds while the count is positive.
    ''' </summary>
    Friend mintHidePopups As Short

    ''' <summary>
    ''' Once set, every later CheckRegistration call returns True without looking at the activation
    ''' result.
    ''' </summary>
    Private mblnCalledRegistration As Boolean

    Public Sub SelectText(ByRef ctl As System.Windows.Forms.TextBox)
        ctl.SelectAll()
    End Sub

    ''' <summary>
    ''' Always False for decisions. Otherwise it walks each connector whose end point is glued to
    ''' the activity's shape, and keeps only those attached at a side other than lngSide. For each
    ''' of these it checks every shape the connector is glued to, and counts the Deliverable shapes
    ''' whose unique ID equals strGUIDOfDeliverable.
    ''' </summary>
    Public Function IsMultipleConnection(ByVal objActivity As Common.ProcessObjects.Activity, ByVal strGUIDOfDeliverable As String, ByVal lngSide As Common.Helper.ProcessNavigatorConstants.ShapeSides) As Boolean

        'if there is more than 1 connection from shapeside
        '(indicates a supressed link to an activity on a different page)
        Dim objConnects As Microsoft.Office.Interop.Visio.Connects
        Dim intCount As Integer
        Dim intCount1 As Integer
        Dim intCount2 As Integer
        Dim strGUID As String

        Dim objShape As Microsoft.Office.Interop.Visio.Shape

        If Not objActivity.IsDecision Then
            intCount = 0
            objShape = objActivity.Source
            objConnects = objShape.FromConnects
            With objConnects
                For intCount1 = 1 To .Count
                    If CType(.Item(intCount1), Microsoft.Office.Interop.Visio.IVConnect).FromPart = Microsoft.Office.Interop.Visio.VisFromParts.visEnd Then
                        ' Subtracting visConnectionPoint turns the Visio part code into a
                        ' connection point row index. For example, visConnectionPoint + 2 gives 2,
                        ' which GetShapeSide maps to a side.
                        If objActivity.GetShapeSide(CType(.Item(intCount1), Microsoft.Office.Interop.Visio.IVConnect).ToPart - Microsoft.Office.Interop.Visio.VisToParts.visConnectionPoint) <> lngSide Then
                            With CType(CType(.Item(intCount1), Microsoft.Office.Interop.Visio.IVConnect).FromSheet, Microsoft.Office.Interop.Visio.IVShape).Connects
                                For intCount2 = 1 To .Count
                                    If Common.Helper.VisioSupport.GetShapeType(CType(.Item(intCount2), Microsoft.Office.Interop.Visio.IVConnect).ToSheet) = "Deliverable" Then
                                        strGUID = CType(CType(.Item(intCount2), Microsoft.Office.Interop.Visio.IVConnect).ToSheet, Microsoft.Office.Interop.Visio.IVShape).UniqueID(1)
                                        If strGUID = strGUIDOfDeliverable Then
                                            intCount += 1I
                                        End If
                                    End If
                                Next
                            End With
                        End If
                    End If
                Next
            End With

            ' A single matching deliverable on any other side is enough to return True.
            If intCount > 0 Then
                IsMultipleConnection = True
            Else
                IsMultipleConnection = False
            End If
        Else
            IsMultipleConnection = False
        End If

    End Function

    ''' <summary>
    ''' The key is "str" followed by the ID, so 12 becomes "str12". The %\n% and %\t% markers become
    ''' a newline and a tab, matched case-insensitively. A new ResourceManager is built on each
    ''' call.
    ''' </summary>
    Public Function GetResourceString(ByVal intID As Integer) As String

        Dim resman As System.Resources.ResourceManager
        Dim strText As String


        resman = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())

        strText = resman.GetString("str" & intID)
        strText = Replace(strText, "%\n%", vbNewLine, 1, -1, CompareMethod.Text)
        strText = Replace(strText, "%\t%", vbTab, 1, -1, CompareMethod.Text)
        GetResourceString = strText

    End Function

    ''' <summary>
    ''' The key is "bmp" followed by the ID, so 5 becomes "bmp5". CType throws if the stored object
    ''' is not a Bitmap, and returns Nothing if the key is absent.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer) As System.Drawing.Bitmap

        'Note: The 'Build Action' of bitmap resouces must be set to 'Embedded Resource'
        '       but, by default, binary files (like bitmaps) are EXCLUDED from projects

        Dim resman As System.Resources.ResourceManager
        Dim strBmp As String
        Dim objBitMap As Object

        resman = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())

        strBmp = "bmp" & intID      'Bitmap key is the delete button, blank page button etc
        objBitMap = resman.GetObject(strBmp)
        GetResourceBitmap = CType(objBitMap, System.Drawing.Bitmap)

    End Function

    ''' <summary>
    ''' Same lookup as the one-argument overload, but when blnTransparency is True, magenta pixels
    ''' are made transparent in the returned bitmap.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer, ByVal blnTransparency As Boolean) As System.Drawing.Bitmap

        'Note: The 'Build Action' of bitmap resouces must be set to 'Embedded Resource'
        '       but, by default, binary files (like bitmaps) are EXCLUDED from projects

        Dim resman As System.Resources.ResourceManager
        Dim strBmp As String
        Dim objBitMap As Object
        Dim objBitMapReturn As System.Drawing.Bitmap

        resman = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())

        strBmp = "bmp" & intID      'Bitmap key is the delete button, blank page button etc
        objBitMap = resman.GetObject(strBmp)
        objBitMapReturn = CType(objBitMap, System.Drawing.Bitmap)
        If blnTransparency = True Then objBitMapReturn.MakeTransparent(System.Drawing.Color.Magenta)
        GetResourceBitmap = objBitMapReturn

    End Function

    ''' <summary>
    ''' The same as the overload above, except the caller picks the colour that becomes transparent.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer, ByVal blnTransparency As Boolean, ByVal colourTransparency As System.Drawing.Color) As System.Drawing.Bitmap

        'Note: The 'Build Action' of bitmap resouces must be set to 'Embedded Resource'
        '       but, by default, binary files (like bitmaps) are EXCLUDED from projects

        Dim resman As System.Resources.ResourceManager
        Dim strBmp As String
        Dim objBitMap As Object
        Dim objBitMapReturn As System.Drawing.Bitmap

        resman = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())

        strBmp = "bmp" & intID      'Bitmap key is the delete button, blank page button etc
        objBitMap = resman.GetObject(strBmp)
        objBitMapReturn = CType(objBitMap, System.Drawing.Bitmap)
        If blnTransparency = True Then objBitMapReturn.MakeTransparent(colourTransparency)
        GetResourceBitmap = objBitMapReturn

    End Function

    ''' <summary>
    ''' The key is "ico" followed by the ID. The result is Nothing when the key is absent.
    ''' </summary>
    Public Function GetResourceIcon(ByVal intID As Integer) As System.Drawing.Icon

        Dim resman As System.Resources.ResourceManager


        resman = New System.Resources.ResourceManager(App.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly())
        GetResourceIcon = CType(resman.GetObject("ico" & intID), System.Drawing.Icon)

    End Function

    ''' <summary>
    ''' GoldMaster is checked first, and TrialLicense is only asked for when it is False. A gold
    ''' master or trial licence gives True without consulting ActivationManager. The first True
    ''' result sets mblnCalledRegistration, and every later call returns True.
    ''' </summary>
    Friend Function CheckRegistration() As Boolean

        ' 
        ' Check if Visio is activated.
        ' 
        Dim objActivation As New Common.Activation.ActivationManager(Renvarex.ProcessNavigator.Common.Activation.trInterface.enumProducts.trMappingEdition)
        Dim objInfo As New Common.Activation.ActivationInfo

        Dim blnTrial As Boolean = False

        Dim blnGoldMaster As Boolean

        blnGoldMaster = objInfo.GoldMaster()

        If blnGoldMaster = False Then
            blnTrial = objInfo.TrialLicense()
        End If

        If mblnCalledRegistration = False Then
            If blnGoldMaster Or blnTrial Then
                CheckRegistration = True                'default messag procesing for goldmaster is to skip the Validation stage
            Else
                CheckRegistration = Not (objActivation.IsActivated())
            End If
            If CheckRegistration Then
                mblnCalledRegistration = True
            End If
        Else
            CheckRegistration = True
        End If

        ' CloseSaveResponse is set to trNo before Close, and both use the name read once from
        ' CurrentFileName, so the same map is configured and then closed.
        If Not CheckRegistration Then
            With gProcessModel.Maps
                Dim strfilename As String
                strfilename = .CurrentFileName
                With .Item(strfilename)
                    .CloseSaveResponse = Common.Helper.ProcessNavigatorConstants.enumCloseSaveResponse.trNo
                End With
                .Close(strfilename)
            End With
        End If

    End Function

End Module
