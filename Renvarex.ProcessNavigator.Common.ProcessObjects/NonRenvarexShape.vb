' Represents a diagram shape that is not one of the process object kinds and writes it to solution
' XML. The shape can be created from a unique ID, from a saved XML node or from a Visio shape.
' SolutionXML2 builds one NonRenvarexShape element in a fixed child order. Every child that has an
' "MR" attribute gets the same owner key: the matching reference when there is one, otherwise the
' HTML-encoded parent map path, then "#", then the unique ID. The save type decides which optional
' children appear, and Upgrade is not supported for this type.
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Class NonRenvarexShape
    Inherits ElementBase
    Private Const c_strNonRenvarexShapeTagName As String = "NonRenvarexShape"

    ''' <summary>
    ''' Builds an empty shape from an ID alone. The base is given only the page, so the Properties
    ''' collection is created here and bound to this instance before any property can be read or
    ''' saved.
    ''' </summary>
    Friend Sub New(ByVal strUniqueID As String, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)
        MyBase.New(objContainingMapPage)
        Me.UniqueID = strUniqueID
        mobjProperties = New Properties(Me)
    End Sub
    'Used when opening a map file to create the shape
    Friend Sub New(ByVal xmlnodeNonRenvarexShape As Xml.XmlNode, ByRef objParentMap As Map, ByVal objContainingMapPage As MapPage)

        ' initialise the MapPage object
        MyBase.New(xmlnodeNonRenvarexShape, objContainingMapPage)

        ' Gives a shape loaded from XML a default style name when the base constructor set none,
        ' so the Style element written later has a value.
        If Me.Style Is Nothing Then
            Me.Style = c_strActivityTagName
        End If
    End Sub

    'Used when a user right clicks a shape on the diagram and selects "Import Non-Renvarex shape"
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map, ByVal objContainingMapPage As MapPage, ByVal blnEnableUpgrade As Boolean)

        ' initialise the MapPage object
        MyBase.New(shpArg, objContainingMapPage)

    End Sub
    ''' <summary>
    ''' Overload that passes the parent Map rather than a MapPage to the base constructor.
    ''' </summary>
    Friend Sub New(ByVal shpArg As Microsoft.Office.Interop.Visio.Shape, ByVal objParentMap As Map)
        MyBase.New(shpArg, objParentMap)
    End Sub
    Public Overrides ReadOnly Property ElementType() As Helper.ProcessNavigatorConstants.ShapeType
        Get
            Return Helper.ProcessNavigatorConstants.ShapeType.trNonRenvarexShape
        End Get
    End Property
    ''' <summary>
    ''' Throws on every call, so callers that upgrade elements must skip this type or handle
    ''' NotSupportedException.
    ''' </summary>
    Public Overrides Sub Upgrade()
        Throw New NotSupportedException()
    End Sub
    ''' <summary>
    ''' Returns the serialized element as one string. Every child except VisioShapeID, UniqueID and
    ''' MatchingReference carries the owner key as an "MR" attribute. For example, with no matching
    ''' reference, a map path of Plan.vsd and UniqueID 42, each MR value is the encoded path
    ''' followed by "#42".
    ''' </summary>
    Friend Overrides ReadOnly Property SolutionXML2(ByVal intSolutionXMLSaveType As Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType) As String
        Get

            Try



                Dim strReturn As String

                ' Elements are appended in a fixed order, and the loader may depend on that order,
                ' so new elements should be added without reordering the existing ones.
                With New Text.StringBuilder

                    'write default shape and a closing tag, and perhaps a matching reference
                    If Not MatchingReference() Is Nothing Then
                        ' The opening tag's UniqueID attribute uses the same owner key as the MR
                        ' attributes, so the element and its children can be matched by one value.
                        .Append(GetXMLElementOpenWithAttributes(c_strNonRenvarexShapeTagName, c_strUniqueIDTagName, MatchingReference()))
                    Else
                        .Append(GetXMLElementOpenWithAttributes(c_strNonRenvarexShapeTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'shape height
                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strHeightTagName, Me.Height, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'hyperlink address (but only outside of a solutionXML file, never face to face with VS, to prevent spurious cellchange events being fired on load)
                    If intSolutionXMLSaveType >= Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                        ' The >= test relies on the enum's numeric order. Every save type at or
                        ' above trSingleFileCatalogue includes this element, and lower types leave
                        ' it out.
                        If Not MatchingReference() Is Nothing Then
                            .Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, Me.HyperlinkAddress, "MR", MatchingReference()))
                        Else
                            .Append(GetXMLElementWithAttributes(c_strHyperlinkAddressTagName, Me.HyperlinkAddress, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                        End If
                    End If

                    'hyperlinks
                    .Append(Me.Hyperlinks.SolutionXML(intSolutionXMLSaveType))

                    'hyperlink sub address (but only outside of a solutionXML file, never face to face with VS, to prevent spurious cellchange events being fired on load)
                    If intSolutionXMLSaveType >= Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                        If Not MatchingReference() Is Nothing Then
                            .Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, Me.HyperlinkSubAddress, "MR", MatchingReference()))
                        Else
                            .Append(GetXMLElementWithAttributes(c_strHyperlinkSubAddressTagName, Me.HyperlinkSubAddress, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                        End If
                    End If

                    'Level
                    If intSolutionXMLSaveType = Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType.trMultiFileCatalogue Then
                        ' Level is written only for an exact match on trMultiFileCatalogue, not
                        ' for higher or lower save types.
                        If Not MatchingReference() Is Nothing Then
                            .Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", MatchingReference()))
                        Else
                            .Append(GetXMLElementWithAttributes(c_strLevelTagName, Me.Level.ToString, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                        End If
                    End If

                    'Name
                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strNameTagName, Me.Name, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'shape PageX
                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strPageXTagName, Me.PageX, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'shape PageY
                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strPageYTagName, Me.PageY, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'properties
                    If intSolutionXMLSaveType >= Helper.ProcessNavigatorConstants.enumSolutionXMLSaveType.trSingleFileCatalogue Then
                        If Not MatchingReference() Is Nothing Then
                            .Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, MatchingReference()))
                        Else
                            .Append(GetXMLElementOpenWithAttributes(c_strPropertiesTagName, c_strUniqueIDTagName, HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                        End If
                        ' Each Property serializes itself and receives the owner key, so its XML
                        ' can be tied back to this shape.
                        For Each gp As [Property] In Me.Properties
                            If Not MatchingReference() Is Nothing Then
                                .Append(gp.SolutionXML2(MatchingReference()))
                            Else
                                .Append(gp.SolutionXML2(HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                            End If
                        Next
                        ' The Properties wrapper is closed inside the same condition that opened
                        ' it, so the open and close tags are always balanced.
                        .Append(GetXMLElementClose(c_strPropertiesTagName))
                    End If

                    'Source file element, and UniqueID

                    If Not Me.MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strSourceNameTagName, Me.SourceName, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    'work out a style name

                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strStyleTagName, Me.Style, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    ' VisioShapeID and the bare UniqueID are written as plain elements without an
                    ' MR attribute, whatever the save type.
                    .Append(GetXMLElement(c_strVisioShapeID, Me.VisioShapeID))
                    .Append(GetXMLElement(c_strUniqueIDTagName, Me.UniqueID))
                    If Not MatchingReference() Is Nothing Then
                        ' The MatchingReference element appears only when a reference exists, so a
                        ' reader can treat its absence as "none".
                        .Append(GetXMLElement(c_strMatchingReference, MatchingReference()))
                    End If

                    'shape width
                    If Not MatchingReference() Is Nothing Then
                        .Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", MatchingReference()))
                    Else
                        .Append(GetXMLElementWithAttributes(c_strWidthTagName, Me.Width, "MR", HTMLEncodeString(Me.ParentMap.FullPathAndFileName) & "#" & Me.UniqueID))
                    End If

                    ' The closing tag must use the same constant as the opening tag at the start
                    ' of the builder.
                    .Append(GetXMLElementClose(c_strNonRenvarexShapeTagName))
                    strReturn = .ToString

                End With

                ' The string is returned only after every element has been appended. A failure
                ' partway through never returns a partial element.
                Return strReturn



            Catch ex As Runtime.InteropServices.COMException

                ' This one COM error code is ignored without raising anything. Any other COM error
                ' is reported to the user.
                If ex.ErrorCode = -2032465768 Then
                    'Na ErrorCode
                Else
                    gProcessModel.EventProgress.RaiseUnanticipatedException("Visio has encountered an unexpected problem saving a Non-Renvarex shape. Please close Visio, re-open and save again", ex)

                End If

                ' Both catch paths return an empty string, so the caller's combined XML simply
                ' leaves this shape out.
                Return ""

            Catch ex As Exception

                ' Non-COM failures are always reported through the progress event before an empty
                ' string is returned.
                gProcessModel.EventProgress.RaiseUnanticipatedException("Unexpected problem saving a Non-Renvarex shape. Please close Viso and re-open your document", ex)

                Return ""

            End Try

        End Get
    End Property
End Class
