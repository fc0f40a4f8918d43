Imports System.IO
Imports System.Xml
Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' Export to Microsoft Office Project (frmExportToProject, task EXPORTTOPROJECT). Writes a
''' Project XML file with one task per activity of the Process Navigator XML hierarchy, outlined
''' as the activities are nested, each linked finish-to-start to its predecessor activities.
''' </summary>
Public Class clsExportToProject

    Private Const c_mstrProjectNamespace As String = "http://schemas.microsoft.com/project"
    Private Const c_mintFinishToStart As Integer = 1

    ''' <summary>
    ''' Exports the loaded maps: their XML hierarchy is written to a temporary file and read from
    ''' there.
    ''' </summary>
    Public Shared Sub ExportToProject(ByVal strTargetFile As String)
        Dim strHierarchyFile As String = Path.GetTempFileName()
        Try
            gProcessObjects.WriteXml(strHierarchyFile)
            ExportToProject(strHierarchyFile, strTargetFile)
        Finally
            File.Delete(strHierarchyFile)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the activities of a Process Navigator XML hierarchy file.
    ''' </summary>
    Public Shared Sub ExportToProject(ByVal strSourceFile As String, ByVal strTargetFile As String)
        Dim xmlSource As New XmlDocument
        Dim xmlProject As New XmlDocument
        Dim xmlRoot As XmlElement
        Dim xmlTasks As XmlElement
        Dim dicTaskUIDs As New Dictionary(Of String, Integer)
        Dim colTasks As New List(Of KeyValuePair(Of XmlElement, XmlNode))

        xmlSource.Load(strSourceFile)
        xmlProject.AppendChild(xmlProject.CreateXmlDeclaration("1.0", "UTF-8", "yes"))
        xmlRoot = CType(xmlProject.AppendChild(xmlProject.CreateElement("Project", c_mstrProjectNamespace)), XmlElement)
        AddElement(xmlRoot, "Name", Path.GetFileName(strTargetFile))
        xmlTasks = AddElement(xmlRoot, "Tasks", Nothing)

        For Each xmlActivity As XmlNode In xmlSource.SelectNodes("/ProcessNavigatorXml/TopLevelActivities/Activity")
            AddTask(xmlTasks, xmlActivity, 1, dicTaskUIDs, colTasks)
        Next

        ' The links are added once every activity has its task, so a predecessor may come later.
        For Each kvpTask As KeyValuePair(Of XmlElement, XmlNode) In colTasks
            For Each xmlUniqueID As XmlNode In kvpTask.Value.SelectNodes("Predecessors/UniqueID")
                If dicTaskUIDs.ContainsKey(xmlUniqueID.InnerText) Then
                    Dim xmlLink As XmlElement = AddElement(kvpTask.Key, "PredecessorLink", Nothing)
                    AddElement(xmlLink, "PredecessorUID", CStr(dicTaskUIDs(xmlUniqueID.InnerText)))
                    AddElement(xmlLink, "Type", CStr(c_mintFinishToStart))
                End If
            Next
        Next

        xmlProject.Save(strTargetFile)
        gEventProgress.RaiseDisplayProgressMessage(colTasks.Count & " activities exported to " & strTargetFile, ProcessNavigatorConstants.MessageStatus.trMedium)
    End Sub

    Private Shared Sub AddTask(ByVal xmlTasks As XmlElement, ByVal xmlActivity As XmlNode, ByVal intOutlineLevel As Integer, ByVal dicTaskUIDs As Dictionary(Of String, Integer), ByVal colTasks As List(Of KeyValuePair(Of XmlElement, XmlNode)))
        Dim intUID As Integer = colTasks.Count + 1
        Dim xmlTask As XmlElement = AddElement(xmlTasks, "Task", Nothing)
        Dim xmlChildren As XmlNodeList = xmlActivity.SelectNodes("Children/Activity")
        Dim xmlUniqueID As XmlNode = xmlActivity.SelectSingleNode("UniqueID")

        AddElement(xmlTask, "UID", CStr(intUID))
        AddElement(xmlTask, "ID", CStr(intUID))
        AddElement(xmlTask, "Name", xmlActivity.SelectSingleNode("Name").InnerText)
        AddElement(xmlTask, "OutlineLevel", CStr(intOutlineLevel))
        AddElement(xmlTask, "Summary", If(xmlChildren.Count > 0, "1", "0"))
        ' An activity reached through several parents links to the task of its first occurrence.
        If xmlUniqueID IsNot Nothing AndAlso Not dicTaskUIDs.ContainsKey(xmlUniqueID.InnerText) Then dicTaskUIDs.Add(xmlUniqueID.InnerText, intUID)
        colTasks.Add(New KeyValuePair(Of XmlElement, XmlNode)(xmlTask, xmlActivity))

        For Each xmlChild As XmlNode In xmlChildren
            AddTask(xmlTasks, xmlChild, intOutlineLevel + 1, dicTaskUIDs, colTasks)
        Next
    End Sub

    Private Shared Function AddElement(ByVal xmlParent As XmlElement, ByVal strName As String, ByVal strValue As String) As XmlElement
        Dim xmlElement As XmlElement = xmlParent.OwnerDocument.CreateElement(strName, c_mstrProjectNamespace)
        If strValue IsNot Nothing Then xmlElement.InnerText = strValue
        xmlParent.AppendChild(xmlElement)
        Return xmlElement
    End Function

End Class
