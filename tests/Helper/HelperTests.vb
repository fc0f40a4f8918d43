Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.Win32
Imports Renvarex.ProcessNavigator.Common.Helper
Imports Xunit

' Part 006: the progress hub every job reports through, run mode, the path helpers and the registry.
Public Class HelperTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new instance and so its own temp folder; the GUID in "N" form keeps
    ''' parallel or earlier runs apart, and Dispose removes the folder with its contents.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx006_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Read at construction so Dispose can put DISPLAY back after the run-mode test sets and clears
    ''' it, since the whole test process shares the environment.
    ''' </summary>
    Private ReadOnly mOldDisplay As String = Environment.GetEnvironmentVariable("DISPLAY")

    ''' <summary>
    ''' Runs before every test, so RunMode, which is reached through the type rather than an
    ''' instance, is reset to unattended even after the run-mode test changes it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mFolder)
        ' a task run: ReportEvent must not stop for a dialog
        ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trUnattended
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing Nothing to SetEnvironmentVariable deletes the variable, so a DISPLAY that was
        ' absent at the start is absent again afterwards.
        Environment.SetEnvironmentVariable("DISPLAY", mOldDisplay)
        Directory.Delete(mFolder, True)
    End Sub

    <Fact>
    Public Sub ReportEventInATaskRunGoesToTheProgressLogAtTheStrengthAlwaysShown()
        Dim hub As New HelperEventProgress
        Dim seen As New List(Of String)
        ' Text and strength are joined with a bar so one equality check covers both; an
        ' exception-type report is expected once on the message event, at trLow.
        AddHandler hub.ProgressDisplayMessage, Sub(text, strength) seen.Add(text & "|" & strength.ToString())
        hub.ReportEvent("No maps loaded", ProcessNavigatorConstants.enumMessageType.trException)
        Assert.Equal({"No maps loaded|trLow"}, seen)
    End Sub

    <Fact>
    Public Sub ExceptionsReachTheirOwnEventsAndNotTheMessageLine()
        Dim hub As New HelperEventProgress
        Dim seen As New List(Of String)
        AddHandler hub.ProgressDisplayMessage, Sub(text, strength) seen.Add("message")
        AddHandler hub.ProgressException, Sub(text, ex) seen.Add("exception " & ex.Message)
        AddHandler hub.ProgressExceptionFromString, Sub(text, detail) seen.Add("anticipated " & detail)
        hub.RaiseUnanticipatedException("Export failed", New InvalidOperationException("boom"))
        hub.RaiseAnticipatedExceptionFromString("Map locked", "in use")
        ' No "message" entry is expected, so neither exception call may also raise
        ' ProgressDisplayMessage; the entries follow the order of the calls.
        Assert.Equal({"exception boom", "anticipated in use"}, seen)
    End Sub

    <Fact>
    Public Sub CancelHoldsUntilTheRunReportsItCompleted()
        Dim hub As New HelperEventProgress
        ' Begun with a total of 3 and then cancelled: Cancelled must stay set through a later
        ' increment and clear only when CancelCompleted is called.
        hub.RaiseProgressBegin("Exporting", 3, ProcessNavigatorConstants.MessageStatus.trMedium, True)
        hub.CancelRequested()
        Assert.True(hub.Cancelled)
        hub.RaiseProgressIncrement("map 1", ProcessNavigatorConstants.MessageStatus.trMedium)
        Assert.True(hub.Cancelled)
        hub.CancelCompleted()
        Assert.False(hub.Cancelled)
    End Sub

    <Fact>
    Public Sub ARunWithADisplayIsInteractiveAndOneWithoutIsNot()
        ' The getter is expected to consult DISPLAY at read time: trNormal reads back unchanged
        ' while DISPLAY is ":99" but as trWindowsNonUserInteractive once the variable is gone.
        ProcessNavigatorSupport.RunMode = ProcessNavigatorConstants.enumRunMode.trNormal
        Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Assert.Equal(ProcessNavigatorConstants.enumRunMode.trNormal, ProcessNavigatorSupport.RunMode)
        Environment.SetEnvironmentVariable("DISPLAY", Nothing)
        Assert.Equal(ProcessNavigatorConstants.enumRunMode.trWindowsNonUserInteractive, ProcessNavigatorSupport.RunMode)
    End Sub

    <Fact>
    Public Sub AFolderIsWithinTheMultiMapRootOnlyBelowIt()
        Dim inner As String = Path.Combine(mFolder, "maps", "level1")
        Directory.CreateDirectory(inner)
        Dim outside As String = Path.Combine(Path.GetTempPath(), "rvx006_out_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(outside)
        Try
            Assert.True(FileSupport.IsPathWithinPath(inner, mFolder))
            ' the code builds paths with \ (MONO_IOMAP maps them); no mapped-drive lookup stops it
            Assert.True(FileSupport.IsPathWithinPath(mFolder & "\maps\level1", mFolder))
            Assert.False(FileSupport.IsPathWithinPath(outside, mFolder))
        Finally
            ' outside is not under mFolder, so Dispose would not remove it; the Finally deletes it
            ' whether or not an assert fails.
            Directory.Delete(outside)
        End Try
    End Sub

    <Fact>
    Public Sub ARelativeLinkResolvesAgainstTheMapFolder()
        Dim mapFolder As String = Path.Combine(mFolder, "maps", "sub")
        ' Worked case: from maps/sub, "../child/child.vsdx" climbs to maps and then descends into
        ' child; a bare "local.vsdx" is joined to the map folder.
        Assert.Equal(Path.Combine(mFolder, "maps", "child", "child.vsdx"), FileSupport.GetFullPathFromRelative("../child/child.vsdx", mapFolder))
        Assert.Equal(Path.Combine(mapFolder, "local.vsdx"), FileSupport.GetFullPathFromRelative("local.vsdx", mapFolder))
    End Sub

    <Fact>
    Public Sub ARegistryValueReadsBackAsWrittenAndTheDefaultStandsInWhenAbsent()
        ' A fresh GUID subkey under the current user keeps each run's values apart, and the
        ' Finally removes the whole subtree.
        Dim key As String = "SOFTWARE\Renvarex\Tests\" & Guid.NewGuid().ToString("N")
        Try
            RegistryInterface.WriteValue(Registry.CurrentUser, key, "Enable Aspose", True)
            RegistryInterface.WriteValue(Registry.CurrentUser, key, "Intranet", mFolder)
            ' The Boolean True is expected to read back as a value that CInt turns into 1; the
            ' default comes back only when a value is absent, as "Missing" shows.
            Assert.Equal(1, CInt(RegistryInterface.ReadValue(Registry.CurrentUser, key, "Enable Aspose", 0)))
            Assert.Equal(mFolder, CStr(RegistryInterface.ReadValue(Registry.CurrentUser, key, "Intranet", "")))
            Assert.Equal("none", CStr(RegistryInterface.ReadValue(Registry.CurrentUser, key, "Missing", "none")))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(key)
        End Try
    End Sub

End Class
