Option Strict On
Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.Collections.Generic
imports Renvarex.DataAccess.VisioFileInterface


''' <summary>
''' Table of a shape's custom properties, keyed by upper-cased name so lookups ignore case. In
''' CurrentVisio mode the shape is re-read on enumeration, and the count comes from the shape.
''' </summary>
Public Class Properties
  Inherits Hashtable


  Private mshpSource As Visio.Shape

  Private mintSourceType As ProcessNavigatorConstants.enumObjMode
  Private mobjOwnerShapeBase As ShapeBase


  'This method will be used with ObjMode is set to Visio and the collection is to refreshed from the associated with the object 
  Friend Sub New(shpObj As Visio.Shape, objOwnerShapeBase As ShapeBase)
    mshpSource = shpObj
    mobjOwnerShapeBase = objOwnerShapeBase
    mintSourceType = ProcessNavigatorConstants.enumObjMode.trVisio
    Refresh()
    gProcessModel.Maps.FirePropertiesAdded(Me.Count)
  End Sub

  'This method will be used with ObjMode is set to Collection and a file is to be opened from a local source 
  Friend Sub New(visioProperties As Renvarex.DataAccess.VisioFileInterface.Property(), objOwnerShapeBase As ShapeBase)
    mobjOwnerShapeBase = objOwnerShapeBase

    mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML
    Refresh(visioProperties)
    gProcessModel.Maps.FirePropertiesAdded(Me.Count)
  End Sub

  Friend Sub New(objOwnerShapeBase As ShapeBase)
    mobjOwnerShapeBase = objOwnerShapeBase
    mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML
    gProcessModel.Maps.FirePropertiesAdded(Me.Count)
  End Sub

  Friend Sub New(xmlNodeProperties As XmlNode, objOwnerShapeBase As ShapeBase)
    mobjOwnerShapeBase = objOwnerShapeBase
    mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML

    Dim objProperty As [Property]
    If xmlNodeProperties.HasChildNodes Then
      For Each objNode As XmlNode In xmlNodeProperties.ChildNodes
        ' Only child elements named exactly "Property" are read; all other nodes are ignored.
        If objNode.Name = "Property" Then
          objProperty = New [Property](objNode, Me)
          Me.Add(objProperty.Name, objProperty)
        End If
      Next
    End If
  End Sub

  Overloads Sub Add(key As String, value As [Property])
    ' Every key is upper-cased here, so Contains, Remove and Item must upper-case too or they will
    ' miss entries. A second name differing only in case makes Hashtable.Add throw.
    MyBase.Add(key.ToUpper, value)
  End Sub

  Overloads Function Contains(key As String) As Boolean
    Return MyBase.Contains(key.ToUpper)
  End Function

  Public Sub DeleteProperty(strPropertyName As String)
    Dim strPropName As String
    Dim intRow As Short
    Dim shpObject As Visio.Shape

    strPropName = "Prop." & strPropertyName
    shpObject = mshpSource
    If shpObject.CellExists(strPropName, CShort(Visio.VisExistsFlags.visExistsAnywhere)) <> 0 Then
      intRow = shpObject.Cells(strPropName).Row
      shpObject.DeleteRow(CShort(Visio.VisSectionIndices.visSectionProp), intRow)

      'Re populate this collection
      Me.Remove(strPropertyName)
      gProcessModel.Maps.FirePropertiesDeleted(1)
    End If
  End Sub

  Public Shadows Function GetEnumerator() As IEnumerator
    ' Rebuilding here replaces every Property object in the table, so references held from an
    ' earlier enumeration are no longer members.
    If mintSourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then Refresh()
    ' Yields Property values rather than DictionaryEntry pairs, in hashtable order rather than row
    ' order.
    Return MyBase.Values.GetEnumerator
  End Function

  Overloads Sub Remove(key As String)
    MyBase.Remove(key.ToUpper)
  End Sub

  Overrides ReadOnly Property Count As Integer
    Get
      If mintSourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
        ' Counts the shape's property rows, not the table. Rows that failed to read in Refresh are
        ' still counted.
        Return CInt(mshpSource.RowCount(CShort(Visio.VisSectionIndices.visSectionProp)))
      Else
        Return MyBase.Count
      End If
    End Get
  End Property

  'Return property object based on name
  '   if does not exist returns nothing
  Default ReadOnly Property Item(key As String) As [Property]
    Get
      Return Me(key, True) 'Automatically create
    End Get
  End Property

  'Return property object based on name
  '   if does not exist returns nothing
  Default ReadOnly Property Item(key As String, blnCreate As Boolean) As [Property]
    Get
      Return Me(key, blnCreate, False)
    End Get
  End Property

  'Return property object based on name
  '   if does not exist returns nothing
  Default ReadOnly Property Item(key As String, blnCreate As Boolean, blnVisible As Boolean) As [Property]
    Get
      Dim objProperty As [Property]
      Dim strPropName As String
      Dim blnCreateLocal As Boolean = False

      If key.Length > 0 Then
        'Replace space with under bar
        strPropName = Replace(key, " ", "_", 1, -1, CompareMethod.Text)
        If Contains(strPropName) Then
          objProperty = CType(MyBase.Item(strPropName.ToUpper), Renvarex.ProcessNavigator.Common.ProcessObjects.Property)
          'Remove property if it was deleted on screen
          If mintSourceType = ProcessNavigatorConstants.enumObjMode.trVisio Then
            ' An entry whose cell no longer exists on the shape is dropped, and re-created only
            ' when blnCreate is set.
            If mshpSource.CellExists("Prop." & strPropName, CShort(Visio.VisExistsFlags.visExistsAnywhere)) = 0 Then
              MyBase.Remove(strPropName.ToUpper)
              objProperty = Nothing
              blnCreateLocal = blnCreate
            End If
          End If
        Else
          objProperty = Nothing 'Not found
          blnCreateLocal = blnCreate
        End If
        If blnCreateLocal Then
          'Not found but request to create it if it does not exist
          'Add to collection but don't write to the file at this point
          If mintSourceType = ProcessNavigatorConstants.enumObjMode.trSolutionXML Then
            objProperty = New Renvarex.ProcessNavigator.Common.ProcessObjects.Property(strPropName, Me)
            Me.Add(objProperty.Name, objProperty)
          Else
            Dim cellProp As Visio.Cell = VisioSupport.GetOrMakeCustomProperty(mshpSource, strPropName, True, False)
            Dim visSection As Visio.Section = mshpSource.Section(CShort(Visio.VisSectionIndices.visSectionProp))
            Dim visRow As Visio.Row = visSection.Row(cellProp.Row)
            With visRow
              Dim objInternalProp As [Property] = New Renvarex.ProcessNavigator.Common.ProcessObjects.Property(visRow, Me)
              Me.Add(objInternalProp.Name, objInternalProp)
              objProperty = objInternalProp
              ' A False blnVisible leaves the new property's visibility as created rather than
              ' hiding it.
              If blnVisible Then objProperty.Visible = True
            End With
          End If
        End If
      Else
        ' A blank name is reported and Nothing is returned, even when creation was requested.
        gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("Blank Property Name", "Property Names cannot be blank")
        objProperty = Nothing
      End If
      Return objProperty
    End Get
  End Property

  'This returns a reference to the shape object that is the owner of this collection
  Public ReadOnly Property OwnerShapeBase As ShapeBase
    Get
      Return mobjOwnerShapeBase
    End Get
  End Property

  'This should be used with caution as there is a member of the collection object that has the same functionality
  Default ReadOnly Property Item(index As Integer) As [Property]
    Get
      Dim iEnumer As IEnumerator

      iEnumer = GetEnumerator()
      ' The index is 1-based: index 3 calls MoveNext three times and returns the third value.
      ' Index 0, or one past the end, leaves Current unset and throws.
      For ind As Integer = 1 To index
        iEnumer.MoveNext()
      Next
      Return CType(iEnumer.Current, [Property])
    End Get
  End Property


  'This routine is used to export unique properties to MasterMaps
  Friend Sub OutputTo(objElementBase As ShapeBase, blnNewPropVisiblity As Boolean)
    Dim objPropertiesTo As Properties

    objPropertiesTo = objElementBase.Properties
    For Each objPropertyFrom As [Property] In Me
      ' Names matched by ExcludePropertyFromOutput are never copied.
      If mdlMain.ExcludePropertyFromOutput(objPropertyFrom.Name) = False Then
        objPropertyFrom.OutputTo(objPropertiesTo, blnNewPropVisiblity)
      End If
    Next
  End Sub

  'This routine is used to export unique properties back to Visio
  Friend Sub OutputTo(objElementBase As ShapeBase)
    Dim objPropertiesTo As Properties

    objPropertiesTo = objElementBase.Properties
    For Each objPropertyFrom As [Property] In Me
      If mdlMain.ExcludePropertyFromOutput(objPropertyFrom.Name) = False Then
        ' Properties with an empty value are not written back to the target shape.
        If objPropertyFrom.Value <> "" Then
          objPropertyFrom.OutputTo(objPropertiesTo)
        End If
      End If
    Next
  End Sub

  Friend Sub WriteXML(objXmlOutputFile As XmlTextWriter)
    objXmlOutputFile.WriteStartElement("Properties") ' Write the opening elem

    For Each objProperty As [Property] In Me
      objProperty.WriteXML(objXmlOutputFile)
    Next

    ' A full end element writes an empty collection as an open and close tag pair rather than a
    ' self-closing tag.
    objXmlOutputFile.WriteFullEndElement()
  End Sub

  Private Sub Refresh()
    Dim objProperty As [Property]
    Dim objSection As Visio.Section
    Dim objRow As Visio.Row
    Dim intProperty As Integer

    ' Clearing first means the table holds only what this pass reads.
    Me.Clear()
    Try
      objSection = mshpSource.Section(CShort(Visio.VisSectionIndices.visSectionProp))
      ' A shape with no property rows leaves the table empty.
      For intProperty = 0 To CInt(mshpSource.RowCount(CShort(Visio.VisSectionIndices.visSectionProp)) - 1)
        Try
          objRow = objSection.Row(CShort(intProperty))
          objProperty = New [Property](objRow, Me)
          Me.Add(objProperty.Name, objProperty)
          objProperty = Nothing
        Catch comEx As System.Runtime.InteropServices.COMException
          ' A row that cannot be read is reported and skipped, and the remaining rows are still
          ' read.
          gProcessModel.EventProgress.RaiseAnticipatedExceptionFromString("While reading properties in " &
            mshpSource.Text & " the " & CStr(intProperty) & "th property could not be read. " &
            "This is most likely caused during the upgrade of an old file and no action is required.", "Property Read Fail")
        End Try
      Next
    Catch ex As Exception
      'Don't report errors - This is probably a Visio Connector
    End Try
  End Sub

  Private Sub Refresh(visioProperties As Renvarex.DataAccess.VisioFileInterface.Property())
    Dim objProperty As [Property]

    Me.Clear()
    For Each visioProperty As Renvarex.DataAccess.VisioFileInterface.Property In visioProperties
      objProperty = New [Property](visioProperty, Me)
      ' Duplicate names in the input make Hashtable.Add throw.
      Me.Add(objProperty.Name, objProperty)
    Next
  End Sub
End Class
