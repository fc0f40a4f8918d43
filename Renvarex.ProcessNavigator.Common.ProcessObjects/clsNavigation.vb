' Wraps shape hyperlinks and map pages for the process navigator object model. Hyperlinks has two
' modes, chosen by its constructor. In the first it is backed by a live Visio Hyperlinks
' collection: every read, add and delete goes to Visio, and items are wrapped on demand. In the
' second it is detached, and Hyperlink objects loaded from solution XML or added later live in a
' private Collection. Each public member branches on HyperlinkSource to pick the mode; SortByLevel
' reorders a Visio-backed set in place, OutputTo copies a set onto another shape, SolutionXML
' serialises it, and MapPages builds typed MapPage entries from XML on top of PagesBase.
Imports System.Text
Imports Renvarex.DataAccess
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' Plain data holder pairing a shape GUID and a hyperlink index with an address and sub-address;
''' the code here only stores and returns these values.
''' </summary>
Friend Class clsHlinkEditHistoryItem
    Private Const c_mstrModuleName As String = "clsHlinkEditHistoryItem"

    Private mstrShapeGUID As String
    Private mstrOriginalAddress As String
    Private mstrOriginalSubAddress As String
    Private mintHyperlinkIndex As Integer

    Public Property ShapeGUID() As String
        Get
            ShapeGUID = mstrShapeGUID
        End Get
        Set(value As String)
            mstrShapeGUID = value
        End Set
    End Property

    Public Property HyperlinkIndex() As Integer
        Get
            HyperlinkIndex = mintHyperlinkIndex
        End Get
        Set(value As Integer)
            mintHyperlinkIndex = value
        End Set
    End Property

    Public Property OriginalAddress() As String
        Get
            OriginalAddress = mstrOriginalAddress
        End Get
        Set(value As String)
            mstrOriginalAddress = value
        End Set
    End Property

    Public Property OriginalSubAddress() As String
        Get
            OriginalSubAddress = mstrOriginalSubAddress
        End Get
        Set(value As String)
            mstrOriginalSubAddress = value
        End Set
    End Property

End Class

Public Class Hyperlinks
    Implements IEnumerable

    ''' <summary>
    ''' Selects the ordering SortSignedArray applies: positive levels end up descending, negative
    ''' levels ascending.
    ''' </summary>
    Private Enum enumSign As Integer
        trPositive = 1
        trNegative = 2
    End Enum

    ''' <summary>
    ''' Set only by the Visio constructor; when it is Nothing the object is in detached mode and
    ''' mcolHyperlinks holds the items instead.
    ''' </summary>
    Private mhlinksSource As Microsoft.Office.Interop.Visio.Hyperlinks

    Private _owner As ShapeBase

    Friend Const c_strHyperlinksTagName As String = "Hyperlinks"

    ''' <summary>
    ''' Detached-mode store; it stays Nothing in Visio mode, so code reading it must first check
    ''' HyperlinkSource.
    ''' </summary>
    Private mcolHyperlinks As Collection

    Friend Sub New(owner As ShapeBase, hlinksSource As Microsoft.Office.Interop.Visio.Hyperlinks)
        _owner = owner
        mhlinksSource = hlinksSource
    End Sub

    ''' <summary>
    ''' Builds a detached set from XML, keeping only child elements named Hyperlink and passing over
    ''' any others.
    ''' </summary>
    Friend Sub New(owner As ShapeBase, xmlnodeHyperlinks As Xml.XmlNode, solutionXmlInterface As Renvarex.DataAccess.VisioFileInterface.SolutionXmlFileInterface)
        _owner = owner
        mcolHyperlinks = New Collection

        Dim objHyperlink As Hyperlink

        If xmlnodeHyperlinks.HasChildNodes Then
            For Each objNode As Xml.XmlNode In xmlnodeHyperlinks.ChildNodes
                If objNode.Name = "Hyperlink" Then
                    objHyperlink = New Hyperlink(Me, objNode, solutionXmlInterface)
                    ' A hyperlink with an empty Name is added without a key and can then only be
                    ' reached by index; a repeated non-empty Name makes Collection.Add throw.
                    mcolHyperlinks.Add(objHyperlink, CStr(IIf(objHyperlink.Name <> "", objHyperlink.Name, Nothing)))
                End If
            Next
        End If
    End Sub

    Friend Sub New(owner As ShapeBase)
        _owner = owner
        mcolHyperlinks = New Collection
    End Sub

    ''' <summary>
    ''' In Visio mode, an existing link with the same Address and SubAddress is reused as is, so no
    ''' duplicate is created and its description, window flag and extra info stay unchanged.
    ''' Otherwise a new Visio hyperlink is appended. In detached mode a new item is always appended
    ''' and bolNewWindow is not used. bolCLL is set on the returned wrapper in both modes.
    ''' </summary>
    Public Function Add(strAddress As String, strSubAddress As String, strDescription As String, Optional bolNewWindow As Boolean = False, Optional bolCLL As Boolean = False, Optional extraInfo As String = "") As Hyperlink

        Dim objHlink As Hyperlink = Nothing
        Dim bolExists As Boolean = False

        If mhlinksSource Is Nothing Then
            objHlink = New Hyperlink(Me, strAddress, strSubAddress, strDescription, extraInfo)
            mcolHyperlinks.Add(objHlink, CStr(IIf(objHlink.Name <> "", objHlink.Name, Nothing)))
        Else
            For Each v As Microsoft.Office.Interop.Visio.Hyperlink In mhlinksSource
                If v.Address = strAddress And v.SubAddress = strSubAddress Then
                    objHlink = New Hyperlink(Me, v)
                    bolExists = True
                    Exit For
                End If
            Next
            If Not bolExists Then
                Dim vHlink As Microsoft.Office.Interop.Visio.Hyperlink = mhlinksSource.Add()
                With vHlink
                    .Address = strAddress
                    .SubAddress = strSubAddress
                    .Description = strDescription
                    ' Boolean to Short conversion gives -1 for True and 0 for False.
                    .NewWindow = CType(bolNewWindow, Short)
                    .ExtraInfo = extraInfo
                End With
                objHlink = New Hyperlink(Me, vHlink)
            End If
        End If

        objHlink.CrossLibraryOPC = bolCLL

        Return objHlink
    End Function

    ''' <summary>
    ''' In Visio mode the loop runs over a collection of fresh wrappers built at call time, so links
    ''' added or deleted in Visio during the loop are not seen by it.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        If Not HyperlinkSource Is Nothing Then
            Return GetHyperlinksFromVisio.GetEnumerator
        Else
            Return mcolHyperlinks.GetEnumerator
        End If

    End Function

    ''' <summary>
    ''' Callers pass a one-based index. Visio mode subtracts one because the Visio collection is
    ''' read here with zero-based indexes, as in GetHyperlinksFromVisio and SortByLevel. The VB
    ''' Collection is already one-based. Each Visio-mode read returns a new wrapper, so two reads of
    ''' the same index do not give the same object.
    ''' </summary>
    Default Public ReadOnly Property Item(intIndex As Integer) As Hyperlink
        Get
            If Not HyperlinkSource Is Nothing Then
                Return New Hyperlink(Me, mhlinksSource.Item(intIndex - 1))
            Else
                Return CType(mcolHyperlinks.Item(intIndex), Hyperlink)
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(strName As String) As Hyperlink
        Get
            If Not HyperlinkSource Is Nothing Then
                Return New Hyperlink(Me, mhlinksSource.Item(strName))
            Else
                Return CType(mcolHyperlinks.Item(strName), Hyperlink)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The index is one-based in both modes; Visio mode resolves the wrapper through Item and
    ''' deletes through it.
    ''' </summary>
    Public Sub Delete(intIndex As Integer)

        If HyperlinkSource Is Nothing Then
            mcolHyperlinks.Remove(intIndex)
        Else
            Item(intIndex).Delete()
        End If

    End Sub

    Public Sub Delete(strName As String)

        If HyperlinkSource Is Nothing Then
            mcolHyperlinks.Remove(strName)
        Else
            Item(strName).Delete()
        End If

    End Sub

    ''' <summary>
    ''' Works only on a Visio-backed set, since it reads mhlinksSource directly. Links are grouped
    ''' by the first character of Description: '+' first, then neutral links in their existing
    ''' order, then '-'. Visio hyperlinks are not moved; instead each slot from index zero is
    ''' overwritten with the next link's properties, so the slot count stays the same.
    ''' </summary>
    Public Sub SortByLevel()
        'This is also copied in the clsPowerLink Class
        Dim encTEmpHyperlinkStore As New Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia
        Dim intPositiveArray() As Integer = Nothing
        Dim intNeutralArray() As Integer = Nothing
        Dim intNegativeArray() As Integer = Nothing
        Dim intIndex As Integer
        ' NewWindow is kept apart because the Hyperlink constructor used below takes only address,
        ' sub-address, description and extra info.
        Dim shtNewWindowArray(mhlinksSource.Count - 1) As Short

        ' Snapshot pass: each link is copied and keyed by its original zero-based index as text,
        ' and that index is appended to its sign bucket before any slot is overwritten.
        For intCount As Integer = 0 To mhlinksSource.Count - 1
            With mhlinksSource(intCount)
                Dim objHlink As Hyperlink = New Hyperlink(Me, .Address, .SubAddress, .Description, .ExtraInfo)
                encTEmpHyperlinkStore.Add(objHlink, CStr(intCount))
                shtNewWindowArray(intCount) = .NewWindow
                ' Descriptions must be non-empty, and positive and negative ones must also hold a
                ' numeric level before the first colon for the later sort, e.g. '+3:Review'.
                Select Case objHlink.Description.Substring(0, 1)
                    Case "+"
                        Dim intNewIndex As Integer
                        If intPositiveArray Is Nothing Then
                            intNewIndex = 0
                        Else
                            intNewIndex = intPositiveArray.GetUpperBound(0) + 1
                        End If
                        ReDim Preserve intPositiveArray(intNewIndex)
                        intPositiveArray(intNewIndex) = intCount
                    Case "-"
                        Dim intNewIndex As Integer
                        If intNegativeArray Is Nothing Then
                            intNewIndex = 0
                        Else
                            intNewIndex = intNegativeArray.GetUpperBound(0) + 1
                        End If
                        ReDim Preserve intNegativeArray(intNewIndex)
                        intNegativeArray(intNewIndex) = intCount
                    Case Else
                        Dim intNewIndex As Integer
                        If intNeutralArray Is Nothing Then
                            intNewIndex = 0
                        Else
                            intNewIndex = intNeutralArray.GetUpperBound(0) + 1
                        End If
                        ReDim Preserve intNeutralArray(intNewIndex)
                        intNeutralArray(intNewIndex) = intCount
                End Select
            End With
        Next

        ' intIndex is the next Visio slot to overwrite and carries on across the three groups.
        ' Example: descriptions '+2:a', 'x', '+5:b', '-1:c', '-3:d' end up as '+5:b', '+2:a', 'x',
        ' '-1:c', '-3:d'.
        intIndex = 0
        If Not intPositiveArray Is Nothing Then
            intPositiveArray = SortSignedArray(intPositiveArray, enumSign.trPositive, encTEmpHyperlinkStore)
            For intCounter As Integer = intPositiveArray.GetLowerBound(0) To intPositiveArray.GetUpperBound(0)
                Dim objStoredHlink As Hyperlink = CType(encTEmpHyperlinkStore(CStr(intPositiveArray(intCounter))), Hyperlink)
                With mhlinksSource(intIndex)
                    .Address = objStoredHlink.Address
                    .SubAddress = objStoredHlink.SubAddress
                    .Description = objStoredHlink.Description
                    .ExtraInfo = objStoredHlink.ExtraInfo
                    .NewWindow = shtNewWindowArray(intPositiveArray(intCounter))
                End With
                intIndex += 1
            Next
        End If

        If Not intNeutralArray Is Nothing Then
            For intCounter As Integer = intNeutralArray.GetLowerBound(0) To intNeutralArray.GetUpperBound(0)
                Dim objStoredHlink As Hyperlink = CType(encTEmpHyperlinkStore(CStr(intNeutralArray(intCounter))), Hyperlink)
                With mhlinksSource(intIndex)
                    .Address = objStoredHlink.Address
                    .SubAddress = objStoredHlink.SubAddress
                    .Description = objStoredHlink.Description
                    .ExtraInfo = objStoredHlink.ExtraInfo
                    .NewWindow = shtNewWindowArray(intNeutralArray(intCounter))
                End With
                intIndex += 1
            Next
        End If

        If Not intNegativeArray Is Nothing Then
            intNegativeArray = SortSignedArray(intNegativeArray, enumSign.trNegative, encTEmpHyperlinkStore)
            For intCounter As Integer = intNegativeArray.GetLowerBound(0) To intNegativeArray.GetUpperBound(0)
                Dim objStoredHlink As Hyperlink = CType(encTEmpHyperlinkStore(CStr(intNegativeArray(intCounter))), Hyperlink)
                With mhlinksSource(intIndex)
                    .Address = objStoredHlink.Address
                    .SubAddress = objStoredHlink.SubAddress
                    .Description = objStoredHlink.Description
                    .ExtraInfo = objStoredHlink.ExtraInfo
                    .NewWindow = shtNewWindowArray(intNegativeArray(intCounter))
                End With
                intIndex += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Insertion sort returning the bucket's original indexes in order of level; -1 marks empty
    ''' slots, which works because stored indexes are never negative. Positive sorting stops at the
    ''' first slot whose level is less than or equal to the new one, giving descending order.
    ''' Negative sorting stops at the first slot whose level is greater or equal, giving ascending
    ''' order. With equal levels, the later link goes before the earlier one.
    ''' </summary>
    Private Function SortSignedArray(intSignedArray() As Integer, intSign As enumSign, encTempHyperlinkStore As Renvarex.ProcessNavigator.Common.Helper.Encyclopaedia) As Integer()

        Dim intSortedArray(intSignedArray.GetUpperBound(0)) As Integer

        For intCount As Integer = intSortedArray.GetLowerBound(0) To intSortedArray.GetUpperBound(0)
            intSortedArray(intCount) = -1
        Next

        ' Example for positives [0, 2] with levels 2 and 5: index 0 lands in the empty slot 0.
        ' Index 2 then stops at slot 0 because 5 is not less than 2, and shifting gives [2, 0].
        For intToSort As Integer = intSignedArray.GetLowerBound(0) To intSignedArray.GetUpperBound(0)
            Dim strHyperlinkDescription1 As String = (CType(encTempHyperlinkStore(CStr(intSignedArray(intToSort))), Hyperlink)).Description
            Dim strLevel1 As String = GetLevelFromDescription(strHyperlinkDescription1)
            Dim intInsertionIndex As Integer = intSortedArray.GetLowerBound(0)
            Dim bolStop As Boolean = False
            Dim strHyperlinkDescription2, strLevel2 As String
            ' Scans from the front for the insertion point; reaching the last slot also stops the
            ' scan, so the index never passes the upper bound.
            Do Until bolStop OrElse intInsertionIndex > intSortedArray.GetUpperBound(0)
                If intSortedArray(intInsertionIndex) = -1 Then
                    bolStop = True
                End If
                If Not bolStop Then
                    strHyperlinkDescription2 = (CType(encTempHyperlinkStore(CStr(intSortedArray(intInsertionIndex))), Hyperlink)).Description
                    strLevel2 = GetLevelFromDescription(strHyperlinkDescription2)
                    If intSign = enumSign.trPositive Then
                        ' Levels are compared as integers, so '10' ranks above '9'; text that CInt
                        ' cannot convert raises an error.
                        If Not CInt(strLevel1) < CInt(strLevel2) Then bolStop = True
                    Else
                        If Not CInt(strLevel1) > CInt(strLevel2) Then bolStop = True
                    End If
                    If intInsertionIndex = intSortedArray.GetUpperBound(0) Then
                        bolStop = True
                    End If
                    If Not bolStop Then intInsertionIndex += 1
                End If
            Loop
            ' Shifts entries one place right from the insertion point. The value pushed off the
            ' end is always the -1 filler, since the array is not yet full during any insertion.
            For intToSlide As Integer = intSortedArray.GetUpperBound(0) - 1 To intInsertionIndex Step -1
                intSortedArray(intToSlide + 1) = intSortedArray(intToSlide)
            Next
            intSortedArray(intInsertionIndex) = intSignedArray(intToSort)
        Next

        Return intSortedArray

    End Function

    ''' <summary>
    ''' Strips one leading '+' or '-' and returns the text up to the first colon after it. For
    ''' '+12:Title' the adjustment is 1, the colon is at 3, and Substring(1, 2) gives '12'.
    ''' </summary>
    Private Function GetLevelFromDescription(strHyperlinkDescription As String) As String

        Dim intPositionAdjustment As Integer = CInt(IIf(strHyperlinkDescription.StartsWith("+") OrElse strHyperlinkDescription.StartsWith("-"), 1, 0))
        Dim intPosition1 As Integer = strHyperlinkDescription.IndexOf(":", intPositionAdjustment)
        Dim strLevel As String = strHyperlinkDescription.Substring(intPositionAdjustment,
                                                                intPosition1 - intPositionAdjustment)

        GetLevelFromDescription = strLevel

    End Function

    Public ReadOnly Property Count() As Integer
        Get
            If Not HyperlinkSource Is Nothing Then
                Return (mhlinksSource.Count)
            Else
                Return mcolHyperlinks.Count
            End If
        End Get
    End Property

    Public ReadOnly Property HyperlinkSource() As Microsoft.Office.Interop.Visio.Hyperlinks
        Get
            HyperlinkSource = mhlinksSource
        End Get
    End Property

    Public ReadOnly Property OwnerShape() As ShapeBase
        Get
            Return _owner
        End Get
    End Property

    ''' <summary>
    ''' Replaces the target shape's hyperlinks with this set's; an empty source leaves the target
    ''' unchanged.
    ''' </summary>
    Friend Sub OutputTo(objShapeBase As ShapeBase)

        If Me.Count > 0 Then
            Dim objHlinks As Hyperlinks = objShapeBase.Hyperlinks
            Dim intCount As Integer = objHlinks.Count
            ' Deletes from the highest index down so the remaining indexes stay valid as items are
            ' removed.
            For intIndex As Integer = intCount To 1 Step -1
                objHlinks.Delete(intIndex)
            Next
            For Each objHlink As Hyperlink In Me
                objHlink.OutputTo(objHlinks)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty Hyperlinks element when there are none; otherwise wraps each link's
    ''' SolutionXML2 output in open and close tags.
    ''' </summary>
    Friend ReadOnly Property SolutionXML(intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get
            Dim strXML As New StringBuilder

            If Count = 0 Then
                strXML.Append(GetXMLElementEmpty(c_strHyperlinksTagName))
            Else
                ' Reads the HTML Convert Hyperlink Circle setting from the current user's registry
                ' hive and passes it on to ShapeUpdateHyperlinks.
                Dim strConvertHyperlinkCircle As Boolean = CBool(RegistryInterface.ReadValue(Microsoft.Win32.Registry.CurrentUser, "SOFTWARE\Renvarex\Process Navigator\Analyst Edition", "HTML Convert Hyperlink Circle", True))
                Dim bolOK As Boolean = False
                ' Any exception from the page update leaves bolOK False, and that value goes to
                ' every hyperlink's SolutionXML2 call, so XML is still produced.
                Try
                    bolOK = OwnerShape.PageBase.ShapeUpdateHyperlinks(OwnerShape.DataAccessSource, strConvertHyperlinkCircle)
                Catch ex As Exception
                End Try

                strXML.Append(GetXMLElementOpen(c_strHyperlinksTagName))
                For Each objHlink As Hyperlink In Me
                    strXML.Append(objHlink.SolutionXML2(bolOK, intSolutionXMLSaveType))
                Next
                strXML.Append(GetXMLElementClose(c_strHyperlinksTagName))
            End If

            Return strXML.ToString

        End Get
    End Property

    ''' <summary>
    ''' Builds new wrappers in zero-based Visio order; the Collection is unkeyed, so it serves only
    ''' for enumeration.
    ''' </summary>
    Private Function GetHyperlinksFromVisio() As Collection

        Dim colTemp As New Collection

        For intCount As Integer = 0 To mhlinksSource.Count - 1
            colTemp.Add(New Hyperlink(Me, mhlinksSource.Item(intCount)))
        Next

        Return colTemp

    End Function

End Class

''' <summary>
''' Typed page collection over PagesBase; both Item overloads cast the base result to MapPage.
''' </summary>
Public Class MapPages
    Inherits PagesBase

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads each child element named MapPage, reports a progress message with the page name
    ''' through gProcessModel, and adds the page keyed by its GlobalUniqueID.
    ''' </summary>
    Public Sub New(xmlnodeMapPages As Xml.XmlNode, ByRef mapArg As Map)

        Dim mappage As MapPage

        If xmlnodeMapPages.HasChildNodes Then
            For Each objNode As Xml.XmlNode In xmlnodeMapPages.ChildNodes
                If objNode.Name = "MapPage" Then
                    mappage = New MapPage(objNode, mapArg)
                    gProcessModel.EventProgress.RaiseDisplayProgressMessage(" Loading Page " & mappage.Name, ProcessNavigatorConstants.MessageStatus.trLow)
                    Add(mappage, mappage.GlobalUniqueID)
                End If
            Next
        End If

    End Sub

    Public Overloads Sub Add(objMapPage As MapPage, strKey As String)
        MyBase.Add(objMapPage, strKey)
    End Sub

    Default Public Overloads ReadOnly Property Item(intIndex As Integer) As MapPage
        Get
            Item = CType(MyBase.Item(intIndex), MapPage)
        End Get
    End Property

    Default Public Overloads ReadOnly Property Item(strKey As String) As MapPage
        Get
            Item = CType(MyBase.Item(strKey), MapPage)
        End Get
    End Property

End Class
