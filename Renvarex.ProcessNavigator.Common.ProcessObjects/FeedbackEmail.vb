' Wraps a process-map feedback e-mail element, built from a Visio shape, an XML node or a bare
' unique ID, and exposes its Address, Subject and IconType through the shared Properties
' collection. SolutionXML2 writes the element as XML in which most child elements carry an "MR"
' reference attribute. OutputTo recreates the element on a generated map page and falls back to a
' style-less creation call when the style's master is missing. Upgrade, which the first
' constructor can run straight away, compares the stored ShapeVersion with version constants and
' stamps newer version strings step by step. TextShape finds or names the child shape that holds
' editable text.
Imports System.Text
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Web
Imports Renvarex.ProcessNavigator.Common.Helper

''' -----------------------------------------------------------------------------
''' <summary>
''' Represents an element on the Process Map.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class FeedbackEmail
    Inherits ElementBase
#Region " Constants "
    ''' <summary>
    ''' Name looked up first by TextShape, and also written onto a child shape once the fallback
    ''' scan picks it, so later lookups by name succeed.
    ''' </summary>
    Private Const c_mstrTextShapeName As String = "TextShape"
    ''' <summary>
    ''' Keys into the Properties collection used by the Address and Subject accessors.
    ''' </summary>
    Private Const c_mstrAddressPropertyName As String = "Address"
    Private Const c_mstrSubjectPropertyName As String = "Subject"

    ''' <summary>
    ''' Version strings parsed with System.Version in Upgrade and written into the "ShapeVersion"
    ''' property by the step functions.
    ''' </summary>
    Private Const c_mstrFeedbackEmailVersion2_4_0 As String = "2.4.0"
    Private Const c_mstrFeedbackEmailVersion2_4_1 As String = "2.4.1"
    Private Const c_mstrFeedbackEmailVersion2_4_2 As String = "2.4.2"
    Private Const c_mstrFeedbackEmailVersion2_4_3 As String = "2.4.3"
    Private Const c_mstrFeedbackEmailVersion2_5_0 As String = "2.5.0"
    Private Const c_mstrFeedbackEmailVersion2_5_1 As String = "2.5.1"
    Private Const c_mstrFeedbackEmailVersion2_6_0 As String = "2.6.0"
    Private Const c_mstrFeedbackEmailVersion2_7_0 As String = "2.7.0"
#End Region

#Region " Public Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates a new instance of an existing <see cref="FeedbackEmail"/> for output.
    ''' </summary>
    '''
    ''' <param name="shpArg">Represents the Visio Shape that is to be wrapped.</param>
    ''' <param name="objContainingMapPage">Represents the containing MapPage.</param>
    ''' <param name="blnEnableUpgrade">Whether or not to enable upgrading before accessing the data in the shape.</param>
    ''' <remarks>    
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, _
                   ByVal objParentMap As Map, _
                   ByVal objContainingMapPage As MapPage, _
                   ByVal blnEnableUpgrade As Boolean)
        ' The base wraps the shape for the containing page; the parent map argument is not
        ' forwarded here.
        MyBase.New(shpArg, objContainingMapPage)
        ' Upgrading runs inside construction, so a caller that enables it gets a shape whose
        ' ShapeVersion may already have changed when the constructor returns.
        If blnEnableUpgrade Then Me.Upgrade()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates a new instance of an existing <see cref="FeedbackEmail"/> for output.
    ''' </summary>
    '''
    ''' <param name="shpArg">Represents the Visio Shape that is to be wrapped.</param>
    ''' <remarks>    
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, _
                    ByVal objParentMap As Map)
        ' This overload passes the parent map rather than a page to the base and never upgrades.
        MyBase.New(shpArg, objParentMap)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates a new instance of a <see cref="FeedbackEmail"/>.
    ''' </summary>
    '''
    ''' <param name="strUniqueID">Represents the UniqueID of the <see cref="FeedbackEmail"/>.</param>
    ''' <param name="objParentMap">Represents the ParentMap.</param>
    ''' <param name="objContainingMapPage">Represents the containing MapPage.</param>
    ''' <remarks>    
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal strUniqueID As String, _
                   ByRef objParentMap As Map, _
                   ByVal objContainingMapPage As MapPage)
        ' No shape is wrapped here; the element exists only in the object model until it is
        ' output.
        MyBase.New(objContainingMapPage)
        Me.UniqueID = strUniqueID
        ' A fresh Properties collection bound to this element gives Address, Subject and IconType
        ' something to look up.
        mobjProperties = New ProcessObjects.Properties(Me)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates a new instance of a <see cref="FeedbackEmail"/>.
    ''' </summary>
    '''
    ''' <param name="xmlnodeFeedbackEmail">Represents the Xml node.</param>
    ''' <param name="objParentMap">Represents the ParentMap.</param>
    ''' <param name="objContainingMapPage">Represents the containing MapPage.</param>
    ''' <remarks>    
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Sub New(ByVal xmlnodeFeedbackEmail As System.Xml.XmlNode, _
                   ByRef objParentMap As Map, _
                   ByVal objContainingMapPage As MapPage)
        ' The base reads the element's data from the XML node.
        MyBase.New(xmlnodeFeedbackEmail, objContainingMapPage)
        ' A node that supplies no style gets the default feedback e-mail style, which OutputTo
        ' later uses to pick the master.
        If Me.Style Is Nothing Then
            Me.Style = "Feedback E-mail"
        End If
    End Sub

#End Region    ' Public Methods

#Region " Public Properties "

    ''' <summary>Returns the Type of this instance as an Enumeration Item.</summary>
    ''' <value>The Type of this Element.</value>
    ''' <remarks>
    ''' </remarks>
    Public Overrides ReadOnly Property ElementType() As ProcessNavigatorConstants.ShapeType
        Get
            ' Callers branch on this value to tell feedback e-mails apart from other elements that
            ' share ElementBase.
            Return ProcessNavigatorConstants.ShapeType.trFeedbackEmail
        End Get
    End Property ' ElementType

#Region "Properties"

    ''' <summary>
    ''' Read-only; the value comes from the "IconType" entry of Properties, so that entry must
    ''' exist.
    ''' </summary>
    Public ReadOnly Property IconType() As String
        Get
            Return Properties("IconType").Value
        End Get
    End Property


    ''' <summary>
    ''' Stored in and read from Properties, so changes follow the property data rather than a field
    ''' on this class.
    ''' </summary>
    Public Property Address() As String
        Get
            Return Properties(c_mstrAddressPropertyName).Value
        End Get
        Set(ByVal Value As String)
            Properties(c_mstrAddressPropertyName).Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Same storage pattern as Address, keyed by the subject constant.
    ''' </summary>
    Public Property Subject() As String
        Get
            Return Properties(c_mstrSubjectPropertyName).Value
        End Get
        Set(ByVal Value As String)
            Properties(c_mstrSubjectPropertyName).Value = Value
        End Set
    End Property

#End Region

#End Region ' Properties

#Region " Internal Properties "

    ''' <summary>
    ''' Builds the element's XML by hand in a fixed child order: Height, Hyperlinks, Name, PageX,
    ''' PageY, optional Properties, Style, VisioShapeID, UniqueID, optional MatchingReference,
    ''' Width. Each "MR" value is MatchingReference when set; otherwise it is the encoded parent map
    ''' path, then "#", then UniqueID, so an element with UniqueID 42 gets the encoded path followed
    ''' by "#42".
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get

            Dim mSB As New System.Text.StringBuilder()


            ' The same reference is used for the root element's UniqueID attribute, so readers can
            ' tie children back to this element.
            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementOpenWithAttributes(c_strFeedbackEmailTagName, c_strUniqueIDTagName, Me.MatchingReference))
            Else
                ' Without a matching reference the map path is needed to keep the reference
                ' distinct between maps, which requires ParentMap to be set.
                mSB.Append(GetXMLElementOpenWithAttributes(c_strFeedbackEmailTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If


            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            mSB.Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))

            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' The save type is compared as a number; only values of 2 and above include the
            ' property block.
            If intSolutionXMLSaveType >= 2 Then
                If Me.MatchingReference IsNot Nothing Then
                    mSB.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, Me.MatchingReference))
                Else
                    mSB.Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                End If
                ' Each property writes its own XML and receives the same reference string, so
                ' properties share the element's "MR" value.
                For Each objProperty As ProcessObjects.Property In Me.Properties
                    If Me.MatchingReference IsNot Nothing Then
                        mSB.Append(objProperty.SolutionXML2(Me.MatchingReference))
                    Else
                        mSB.Append(objProperty.SolutionXML2(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If
                Next
                mSB.Append(GetXMLElementClose(c_strPropertiesTagName))
            End If

            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If

            ' These two identifiers are written as plain elements without the "MR" attribute.
            mSB.Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
            mSB.Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
            ' The MatchingReference element appears only when a reference exists; without one it
            ' is left out rather than written empty.
            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElement(c_strMatchingReference, Me.MatchingReference))
            End If

            If Me.MatchingReference IsNot Nothing Then
                mSB.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", Me.MatchingReference))
            Else
                mSB.Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
            End If
            ' Closes the root element opened at the top; every branch above appends balanced open
            ' and close tags.
            mSB.Append(GetXMLElementClose(c_strFeedbackEmailTagName))

            Return mSB.ToString()
        End Get
    End Property

#End Region ' Internal Properties

#Region " Friend Methods "

    ''' <summary>
    ''' Copies this element onto another page by creating a new feedback e-mail there and handing it
    ''' to the base for the shared copy work.
    ''' </summary>
    Friend Overloads Sub OutputTo(ByVal objGeneratedMapPage As MapPage)
        Dim pntDropPosition As Point
        ' Each call takes the page's next drop position, so repeated outputs land at the positions
        ' the page hands out.
        pntDropPosition = objGeneratedMapPage.NextDropPosition
        Dim objNewFeedbackEmail As ProcessObjects.FeedbackEmail
        Try
            ' The first attempt keeps this element's style so the copy uses the same master.
            objNewFeedbackEmail = objGeneratedMapPage.CreateFeedbackEmail(Me.Name, Me.Style, pntDropPosition.X, pntDropPosition.Y)
        Catch ex As ProcessObjects.FeedbackEmailMasterNotFoundException
            ' When the style's master cannot be found, the overload without a style is used; Point
            ' holds integers, so the coordinates are converted to Double for that call.
            objNewFeedbackEmail = objGeneratedMapPage.CreateFeedbackEmail(Me.Name, CDbl(pntDropPosition.X), CDbl(pntDropPosition.Y))
        End Try
        ' The base OutputTo receives the newly created element, whichever creation path succeeded.
        MyBase.OutputTo(objNewFeedbackEmail)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>Upgrades the shape to the current version.</summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub Upgrade()
        ' Only shapes that VisioSupport's shape check accepts are upgraded; any other shape is
        ' left untouched.
        If VisioSupport.IsRenvarexShape(Me.Source) Then
            Dim intCurrentVersion As Version
            Dim intShapeVersion As Version = Nothing
            Dim blnSuccess As Boolean = True
            ' A failure while reading the version raises an anticipated-exception event and skips
            ' every step, so a shape with an unreadable version is not changed.
            Try
                intShapeVersion = Me.ShapeVersion
            Catch ex As Exception
                gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("A Hyperlink Circle could not be upgraded.", "There was a problem reading the Hyperlink Circle's version.")
                blnSuccess = False
            End Try

            ' The shape version is read once, and both comparisons use that original value even
            ' after the first step rewrites ShapeVersion.
            If blnSuccess Then
                intCurrentVersion = New Version(c_mstrFeedbackEmailVersion2_4_0)
                ' Runs when the shape version is 2.4.0 or lower: for 2.4.0 the comparison is 0, so
                ' the step still runs.
                If intCurrentVersion.CompareTo(intShapeVersion) >= 0 Then
                    blnSuccess = UpgradeFeedbackEmailTo2_4_1()
                End If
            End If
            ' Each step runs only when the one before it reported success.
            If blnSuccess Then
                intCurrentVersion = New Version(c_mstrFeedbackEmailVersion2_4_2)
                ' Strictly lower than 2.4.2; for example, a shape at 2.4.0 passes both steps and
                ' ends stamped 2.4.2, a shape at 2.4.1 gets only this step, and 2.4.2 or later
                ' gets neither.
                If intCurrentVersion.CompareTo(intShapeVersion) > 0 Then
                    blnSuccess = UpgradeFeedbackEmailTo2_4_2()
                End If
            End If
        End If
    End Sub ' Upgrade

    ''' <summary>
    ''' Adds the feedback e-mail type tag to the shape before stamping 2.4.1; it always returns True
    ''' once the calls finish without throwing.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_4_1() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.4.0", ProcessNavigatorConstants.MessageStatus.trLow)
        Dim blnSuccess As Boolean = False

        ' Tags the Visio shape itself, so the change persists in the drawing.
        VisioSupport.AddShapeType(Me.Source, c_strFeedbackEmailTagName)

        ' Stamping the version marks the step as done for later reads of ShapeVersion.
        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_4_1
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Shows a progress message and stamps 2.5.0 into ShapeVersion; returns True.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_5_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.4.1", ProcessNavigatorConstants.MessageStatus.trLow)
        Dim blnSuccess As Boolean = False

        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_5_0
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Only reports progress and stamps 2.4.2; nothing else on the shape changes.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_4_2() As Boolean
        Dim blnSuccess As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.4.1", ProcessNavigatorConstants.MessageStatus.trLow)
        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_4_2
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Same pattern as the other steps, stamping 2.4.3.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_4_3() As Boolean
        Dim blnSuccess As Boolean = False
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.4.2", ProcessNavigatorConstants.MessageStatus.trLow)
        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_4_3
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Stamps 2.6.0 after the progress message and returns True.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_6_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.5.0", ProcessNavigatorConstants.MessageStatus.trLow)
        Dim blnSuccess As Boolean = False

        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_6_0
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Stamps 2.5.1 after the progress message and returns True.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_5_1() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.5.0", ProcessNavigatorConstants.MessageStatus.trLow)
        Dim blnSuccess As Boolean = False

        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_5_1
        blnSuccess = True
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Stamps 2.7.0 after the progress message and returns True.
    ''' </summary>
    Private Function UpgradeFeedbackEmailTo2_7_0() As Boolean
        gProcessModel.EventProgress.RaiseDisplayProgressMessage("Upgrading " & Me.Name & " From v2.5.0", ProcessNavigatorConstants.MessageStatus.trLow)
        Dim blnSuccess As Boolean = False
        Me.Properties("ShapeVersion").Value = c_mstrFeedbackEmailVersion2_7_0
        blnSuccess = True
        Return blnSuccess
    End Function


#End Region ' Friend Methods

    ''' <summary>
    ''' Returns the child shape that carries the element's text, found by name first and otherwise
    ''' by scanning; returns Nothing when no child qualifies, including when the shape has no
    ''' children.
    ''' </summary>
    Private ReadOnly Property TextShape() As Microsoft.Office.Interop.Visio.Shape
        Get
            Dim shpText As Microsoft.Office.Interop.Visio.Shape = Nothing
            Dim blnFoundTextShape As Boolean = False
            blnFoundTextShape = False
            With Me.Source
                With .Shapes
                    ' Lookup by name throws a COMException when no child has that name, so the
                    ' exception serves as the not-found signal.
                    Try
                        shpText = .Item(c_mstrTextShapeName)
                        blnFoundTextShape = True
                    Catch exCOM As COMException
                        ' Only the one error code tested here counts as not found; any other COM
                        ' error is rethrown to the caller.
                        Select Case exCOM.ErrorCode
                            Case Is = -2032465660
                                blnFoundTextShape = False
                            Case Else
                                Throw exCOM
                        End Select
                    End Try
                    ' Only when the named child is missing does the scan run.
                    If Not blnFoundTextShape Then
                        ' Scans from the last child to the first, so when several children qualify
                        ' the one with the highest index wins.
                        For i As Integer = .Count To 1 Step -1
                            Dim intRes As Integer
                            shpText = .Item(i)
                            ' A LockTextEdit result of 0 means text editing is not locked, which
                            ' marks the child as the text holder.
                            With shpText.Cells("LockTextEdit")
                                intRes = .ResultInt(Microsoft.Office.Interop.Visio.VisUnitCodes.visNoCast, Microsoft.Office.Interop.Visio.VisRoundFlags.visTruncate)
                                If intRes = 0 Then blnFoundTextShape = True
                            End With
                            If blnFoundTextShape Then Exit For
                        Next
                        ' Naming the chosen child means the next call finds it by name without
                        ' scanning again.
                        If blnFoundTextShape Then
                            shpText.Name = c_mstrTextShapeName
                        Else
                            shpText = Nothing
                        End If
                    End If
                End With
            End With
            ' After a failed scan shpText is reset to Nothing, so it never returns the last child
            ' that was checked.
            Return shpText
        End Get
    End Property


End Class ' FeedbackEmail
