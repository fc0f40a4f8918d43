Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Renvarex.Infrastructure
Imports Xunit

' Part 005: the XML retry load, path and string helpers that the other parts call.
Public Class InfrastructureTests
    ''' <summary>
    ''' Each test instance gets its own uniquely named temp folder for the files it writes.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx005_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    <Fact>
    Public Sub LoadWithRetriesWaitsForALockedFileAndThenLoadsIt()
        Dim file As String = Path.Combine(mFolder, "locked.xml")
        IO.File.WriteAllText(file, "<root a=""1""/>")
        Dim doc As New XmlDocument()
        ' FileShare.None makes every open by LoadWithRetries fail with an IOException until the
        ' thread disposes this stream after 300 ms; with 100 attempts 50 ms apart, the load
        ' succeeds after roughly six waits.
        Using lock As New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Dim release As New Thread(Sub()
                                          Thread.Sleep(300)
                                          lock.Dispose()
                                      End Sub)
            release.Start()
            doc.LoadWithRetries(file, 100, 50)
            ' Joining first ensures the release thread has finished its Dispose before the Using
            ' block disposes the same stream.
            release.Join()
        End Using
        Assert.Equal("1", doc.DocumentElement.GetAttribute("a"))
    End Sub

    <Fact>
    Public Sub LoadWithRetriesGivesUpAfterTheConfiguredAttemptsAndRethrowsBadXmlAtOnce()
        Dim file As String = Path.Combine(mFolder, "held.xml")
        IO.File.WriteAllText(file, "<root/>")
        Dim doc As New XmlDocument()
        Using lock As New FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            ' With 3 attempts and 100 ms between them, the two waits take about 200 ms; the 180 ms
            ' floor leaves slack for timer granularity.
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Assert.ThrowsAny(Of IOException)(Sub() doc.LoadWithRetries(file, 3, 100))
            ' three attempts, two waits between them
            Assert.InRange(watch.ElapsedMilliseconds, 180, 5000)
        End Using

        Dim bad As String = Path.Combine(mFolder, "bad.xml")
        ' "<root>" is never closed, so loading throws XmlException; the under-one-second check
        ' shows malformed XML is rethrown without retry waits, and a missing file surfaces as
        ' FileNotFoundException.
        IO.File.WriteAllText(bad, "<root>")
        Dim badWatch As Stopwatch = Stopwatch.StartNew()
        Assert.Throws(Of XmlException)(Sub() doc.LoadWithRetries(bad))
        Assert.True(badWatch.ElapsedMilliseconds < 1000)
        Assert.Throws(Of FileNotFoundException)(Sub() doc.LoadWithRetries(Path.Combine(mFolder, "none.xml")))
    End Sub

    <Fact>
    Public Sub EnumerateFilesWithExtensionsMatchesTheExtensionWhateverItsCase()
        IO.File.WriteAllText(Path.Combine(mFolder, "a.VSDX"), "")
        IO.File.WriteAllText(Path.Combine(mFolder, "b.vdx"), "")
        IO.File.WriteAllText(Path.Combine(mFolder, "c.txt"), "")
        Dim names = New DirectoryInfo(mFolder).EnumerateFilesWithExtensions({".vsdx", ".vdx"}).Select(Function(f) f.Name).OrderBy(Function(n) n).ToArray()
        Assert.Equal({"a.VSDX", "b.vdx"}, names)
    End Sub

    <Fact>
    Public Sub StringHelpersReplaceWithoutRematchingAndOnlyAtTheStart()
        ' Worked case: ignoring case, "X" matches "x" and becomes "xx", giving "axxa"; the
        ' inserted text is not searched again.
        Assert.Equal("axxa", "aXa".ReplaceEx("x", "xx", StringComparison.OrdinalIgnoreCase))
        ' Only the leading "\\srv\share" becomes "Z:"; the same text later in the string is left
        ' as it is.
        Assert.Equal("Z:\a\\srv\share", "\\srv\share\a\\srv\share".ReplaceStart("\\srv\share", "Z:"))
        Assert.Equal("Dir/", "Dir".EnsureTrailingString("/"))
        Assert.Equal("Dir/", "Dir/".EnsureTrailingString("/"))
        ' An empty string counts as a value and is kept; only Nothing is replaced by the default.
        Assert.Equal("", CStr("").WithDefault("x"))
        Assert.Equal("x", CStr(Nothing).WithDefault("x"))
    End Sub

    <Fact>
    Public Sub CollectionHelpersExcludeARangeAndFindItemsInPlainSequences()
        Dim items As IEnumerable(Of Integer) = Enumerable.Range(0, 6)
        ' Exclude(2, 3) drops three items starting at index 2, so 0..5 loses 2, 3 and 4; in
        ' Range(0, 6) each item equals its index, and an absent item gives -1.
        Assert.Equal({0, 1, 5}, items.Exclude(2, 3).ToArray())
        Assert.Equal(4, items.IndexOf(4))
        Assert.Equal(-1, items.IndexOf(9))
        Dim untyped As IEnumerable = New ArrayList From {"a", "b", "a"}
        ' The non-generic ArrayList becomes a typed sequence, whose last "a" sits at index 2.
        Assert.Equal(2, untyped.AsEnumerable(Of String)().LastIndexOf("a"))
    End Sub
End Class
