Option Explicit On

Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' Browses for the external map an element drills down to and puts the chosen file into the text
''' box, relative to the map's folder when the relative box is ticked.
''' </summary>
Friend Class ExternalFileDialog

    Private mcdNavigation As OpenFileDialog
    Private mtxtExternal As TextBox
    Private mstrMapPath As String
    Private mblnRelative As Boolean

    Public Sub New(ByVal cdNavigation As OpenFileDialog, ByVal txtExternal As TextBox, ByVal strMapPath As String, ByVal blnRelative As Boolean)
        mcdNavigation = cdNavigation
        mtxtExternal = txtExternal
        mstrMapPath = strMapPath
        mblnRelative = blnRelative
    End Sub

    Public Sub SelectFile()
        Dim strFullPath As String

        ' The dialog needs a full path to start on the current file.
        If mblnRelative AndAlso mtxtExternal.Text <> "" Then
            strFullPath = FileSupport.GetFullPathFromRelative(mtxtExternal.Text, mstrMapPath)
        Else
            strFullPath = mtxtExternal.Text
        End If

        With mcdNavigation
            .Title = "Drill Down to External File"
            .Filter = "Visio Files(*.vsdx;*.vsdm;*.vdx;*.vsd)|*.vsdx;*.vsdm;*.vdx;*.vsd|All Files(*.*)|*.*"
            .ShowReadOnly = False
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = strFullPath

            If .ShowDialog() = DialogResult.OK Then
                If mblnRelative Then
                    mtxtExternal.Text = FileSupport.GetRelativePath(mstrMapPath, .FileName, Nothing)
                Else
                    mtxtExternal.Text = .FileName
                End If
            End If
        End With
    End Sub

End Class
