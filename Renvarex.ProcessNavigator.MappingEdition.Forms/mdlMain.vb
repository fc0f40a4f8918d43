Option Compare Text
Option Explicit On
Option Strict On

Imports System.Drawing.Text
Imports System.IO
Imports System.Reflection
Imports Renvarex.ProcessNavigator.Common
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorConstants
Imports Renvarex.ProcessNavigator.Common.Helper.ProcessNavigatorSupport
Imports Renvarex.ProcessNavigator.Common.Helper.CustomPropertiesSupport
Imports PN_MAPPING = Renvarex.ProcessNavigator.MappingEdition
''' <summary>
''' Holds state shared by every form in this assembly. gProcessObjects is set by the trInterface
''' constructor and cleared by its Dispose, so it is Nothing before the first trInterface is built
''' and after any instance is disposed.
''' </summary>
Friend Module mdlMain

    '--------------------------------------------------------
    'Module Name: mdlMain
    'Description: Main module holding the routines for the forms
    '
    '--------------------------------------------------------

    ' store instance of the main application object
    Friend gProcessObjects As ProcessObjects.ProcessModel
    ''' <summary>
    ''' Created once when the module is first used. Every trInterface returns this same object from
    ''' EventProgress.
    ''' </summary>
    Friend gEventProgress As New Helper.HelperEventProgress()


    '--------------------------------------------------------
    'Routine Name: GetResourceString
    'Description: This routine is used to load strings from the .resx file
    '                  The same file as is used for VBA developed resx file.
    '
    'Parameters: intID = ID code of String
    '--------------------------------------------------------
    Public Function GetResourceString(ByVal intID As Integer) As String
        ' Access the ResX from this project
        Dim MyResources As New Resources.ResourceManager(App.ResourceBaseName, _
            [Assembly].GetExecutingAssembly)

        ' The resource key is "str" followed by the ID, so 12 reads "str12". A missing key gives
        ' Nothing.
        GetResourceString = MyResources.GetString("str" & CStr(intID))
        ' Resource text stores line breaks and tabs as the literal tokens %\n% and %\t%. They are
        ' expanded here to CR LF and a tab.
        GetResourceString = Replace(GetResourceString, "%\n%", vbCrLf)
        GetResourceString = Replace(GetResourceString, "%\t%", vbTab)
    End Function

    ''' <summary>
    ''' Each call builds a new ResourceManager and reads the key "bmp" plus the ID. A missing key
    ''' returns Nothing, and a resource that is not a Bitmap throws InvalidCastException.
    ''' </summary>
    Public Function GetResourceBitmap(ByVal intID As Integer) As Drawing.Bitmap
        ' Access the ResX from this project
        Dim MyResources As New Resources.ResourceManager(App.ResourceBaseName, _
            [Assembly].GetExecutingAssembly)

        Dim strProperty As String = "bmp" & CStr(intID)

        Return CType(MyResources.GetObject(strProperty), System.Drawing.Bitmap)
    End Function

    Public Function GetResourceBitmap(ByVal intID As Integer, ByVal blnTransparency As Boolean) As System.Drawing.Bitmap
        ' Access the ResX from this project
        Dim MyResources As New Resources.ResourceManager(App.ResourceBaseName, _
            [Assembly].GetExecutingAssembly)

        Dim strProperty As String = "bmp" & CStr(intID)

        GetResourceBitmap = CType(MyResources.GetObject(strProperty), System.Drawing.Bitmap)

        ' Magenta pixels become transparent. A missing bitmap makes this call throw, because the
        ' result is Nothing.
        If blnTransparency = True Then
            GetResourceBitmap.MakeTransparent(Color.Magenta)
        End If
    End Function

    Public Function GetResourceBitmap(ByVal intID As Integer, _
                                      ByVal blnTransparency As Boolean, _
                                      ByVal colourTransparency As Color) As Drawing.Bitmap
        ' Access the ResX from this project
        Dim MyResources As New Resources.ResourceManager(App.ResourceBaseName, _
            [Assembly].GetExecutingAssembly)

        Dim strProperty As String = "bmp" & CStr(intID)

        GetResourceBitmap = CType(MyResources.GetObject(strProperty), System.Drawing.Bitmap)

        ' The colour is used only when blnTransparency is True. Otherwise the bitmap is returned
        ' as stored.
        If blnTransparency = True Then
            GetResourceBitmap.MakeTransparent(colourTransparency)
        End If
    End Function

    Public Function GetResourceIcon(ByVal intID As Integer) As System.Drawing.Icon
        ' Access the ResX from this project
        Dim MyResources As New Resources.ResourceManager(App.ResourceBaseName, _
            [Assembly].GetExecutingAssembly)

        ' The key is "ico" plus the ID, and a missing key returns Nothing.
        GetResourceIcon = CType(MyResources.GetObject("ico" & CStr(intID)), System.Drawing.Icon)
    End Function


    '--------------------------------------------------------
    'Routine Name: SelectText
    'Description: This routine is used to automatically select the
    '                  text in the box when a user tabs on to it.
    'Parameters: ctl = the TextBox whose text is selected
    '--------------------------------------------------------
    Public Sub SelectText(ByRef ctl As System.Windows.Forms.TextBox)
        ' Any error from SelectAll is ignored, including a Nothing control.
        On Error Resume Next

        ctl.SelectAll()

    End Sub

    '--------------------------------------------------------
    'Routine Name: About
    'Description: display the About form
    '--------------------------------------------------------
    Public Sub About()

        Dim frmMyForm As New frmAbout()
        frmMyForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frmMyForm.Dispose()
        frmMyForm = Nothing

    End Sub

End Module
