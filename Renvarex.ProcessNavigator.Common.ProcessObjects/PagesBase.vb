' Keyed page collection built on Encyclopaedia, where each string key is normalised before it
' reaches the base store. A key is split on "!" and only its first segment goes through
' GetPNFileName, so Add, Delete, both RenameKey overloads and the string indexer all resolve to
' the same stored key. The integer indexer and the old position in the index-based rename skip
' normalisation.
Imports System.Collections.Generic
Imports Renvarex.ProcessNavigator.Common.Helper
Public Class PagesBase : Inherits Encyclopaedia

    Friend Sub New()
        ' No public Instantiation
    End Sub
    Public Overloads Sub Add(objPageBase As PageBase, strKey As String)
        Dim strPageKey As String = GetPageKey(strKey)
        MyBase.Add(objPageBase, strPageKey)
    End Sub
    Public Overloads Sub Delete(strKey As String)
        Dim strPageKey As String = GetPageKey(strKey)
        MyBase.Remove(strPageKey)
    End Sub
    Overloads Sub RenameKey(strOldKey As String, strNewKey As String)
        Dim strPageKey As String = GetPageKey(strOldKey)
        Dim strPageNewKey As String = GetPageKey(strNewKey)
        MyBase.RenameKey(strPageKey, strPageNewKey)
    End Sub
    Overloads Sub RenameKey(intIndex As Integer, strNewKey As String)
        Dim strPageNewKey As String = GetPageKey(strNewKey)
        MyBase.RenameKey(intIndex, strPageNewKey)
    End Sub
    Default ReadOnly Property Item(intIndex As Integer) As PageBase
        Get
            Dim result As PageBase = DirectCast(MyBase.Item(intIndex), PageBase)
            Return result
        End Get
    End Property
    Default ReadOnly Property Item(strKey As String) As PageBase
        Get
            Dim strPageKey As String = GetPageKey(strKey)
            Dim result As PageBase = DirectCast(MyBase.Item(strPageKey), PageBase)
            Return result
        End Get
    End Property
    Private Function GetPageKey(strKey As String) As String

        ' For example "A.vdx!Page-1" becomes GetPNFileName("A.vdx") followed by "!Page-1", and
        ' later segments are kept as they are. A key without "!" is a single segment, and a
        ' Nothing key makes Split throw NullReferenceException.
        Dim astrKey() As String = strKey.Split("!"c)
        Dim strPageKey As String = GetPNFileName(astrKey(0))
        astrKey(0) = strPageKey
        GetPageKey = String.Join("!", astrKey)

    End Function

End Class
