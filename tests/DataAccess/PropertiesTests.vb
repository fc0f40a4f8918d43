Imports System.IO
Imports Microsoft.Win32
Imports Renvarex.DataAccess
Imports Renvarex.DataAccess.Entities.Properties
Imports Xunit

' Part 002: the Properties.xml and process-metrics files, and the defaults shipped for them.
Public Class PropertiesTests
    ''' <summary>
    ''' A GUID in N format (32 hex digits) names a per-instance folder, so runs do not share files.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "rvx002_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is a subkey of HKEY_CURRENT_USER. Its value stays set after a test, so each test that
    ''' builds ProcessMetrics writes its own path there first.
    ''' </summary>
    Private Const MetricsKey As String = "SOFTWARE\Renvarex\Process Navigator\Analyst Edition"

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    <Fact>
    Public Sub PropertiesFileIsReadIntoGroupsAndRows()
        Dim file As String = Path.Combine(mFolder, "Properties.xml")
        IO.File.WriteAllText(file,
            "<Properties><ActivityProperties><group groupName=""G"" groupCaption=""General"">" &
            "<row rowName=""Due Date"" rowCaption=""Due"" rowType=""3""><rowValue>A</rowValue><rowValue>B</rowValue></row>" &
            "<row rowName=""Cost"" rowCaption=""Cost"" rowType=""1"" rowMask=""999"" rowAggregable=""true"" rowAggregationMethod=""max"">12</row>" &
            "</group></ActivityProperties><DeliverableProperties/><NodeProperties/></Properties>")

        ' The constructor reads the file it is given. The three sections become
        ' ActivityProperties, DeliverableProperties and NodeProperties.
        Dim props As New Properties(file)
        Dim group = Assert.IsType(Of Group)(props.ActivityProperties.Single())
        Assert.Equal("General", group.Caption)
        ' An always-true predicate lists every row in every group, in file order.
        Dim rows = props.ActivityProperties.FindProperties(Function(p) True).ToArray()
        ' The space in the rowName attribute comes back as an underscore in Name, while the
        ' caption keeps its own text.
        Assert.Equal("Due_Date", rows(0).Name)
        ' Each rowValue child element becomes one entry of Values, in order.
        Assert.Equal({"A", "B"}, rows(0).Values)
        Assert.Same(group, rows(0).Parent)
        ' The rowMask attribute becomes Mask, and the row element's own text becomes Value.
        Assert.Equal({"999", "12"}, {rows(1).Mask, rows(1).Value})
        ' The lowercase attribute text "max" maps to AggregationMethod.Max.
        Assert.Equal(AggregationMethod.Max, rows(1).AggregationMethod)
        ' An empty section element yields an empty collection, not Nothing.
        Assert.Empty(props.NodeProperties)
    End Sub

    <Fact>
    Public Sub MalformedFilesFallBackToTheShippedDefaults()
        Dim bad As String = Path.Combine(mFolder, "bad.xml")
        ' The XML is cut off after the opening tags, so it cannot parse.
        IO.File.WriteAllText(bad, "<Properties><ActivityProperties>")

        ' The unparseable file does not throw. The shipped defaults are loaded instead, and they
        ' include an Owner row.
        Dim props As New Properties(bad)
        Assert.Contains(props.ActivityProperties.FindProperties(Function(p) True), Function(p) p.Name = "Owner")

        ' ProcessMetrics finds its file through this registry value rather than through a
        ' constructor argument.
        Registry.CurrentUser.CreateSubKey(MetricsKey).SetValue("Process Metrics File", bad)
        Dim metrics As New ProcessMetrics()
        ' The shipped metrics defaults are expected to contain a Cost row marked aggregable.
        Assert.Contains(metrics.ActivityProperties.FindProperties(Function(p) True), Function(p) p.Name = "Cost" AndAlso p.Aggregable)
    End Sub

    <Fact>
    Public Sub MetricsReplaceSameNamedPropertiesWhenCombined()
        Dim file As String = Path.Combine(mFolder, "metrics.xml")
        ' The metric row is named "owner" in lowercase, and it sets the DisplayProperty flag so
        ' that the merge can be seen to carry it over.
        IO.File.WriteAllText(file,
            "<ProcessMetrics><ActivityProperties><row rowName=""owner"" rowCaption=""Owner metric"" rowType=""0"" rowDisplayProperty=""True""/></ActivityProperties>" &
            "<DeliverableProperties/><NodeProperties/></ProcessMetrics>")
        Registry.CurrentUser.CreateSubKey(MetricsKey).SetValue("Process Metrics File", file)

        ' A path that does not exist gives the shipped defaults, which already hold an Owner row.
        Dim props As New Properties(Path.Combine(mFolder, "missing.xml"))
        ' The row count is taken before combining, so the final assertion can show that the metric
        ' replaced a row instead of adding one.
        Dim before As Integer = props.ActivityProperties.FindProperties(Function(p) True).Count()
        Dim metrics As New ProcessMetrics()
        metrics.CombineInto(props)

        ' String.Compare with ignoreCase True matches "owner" and "Owner" alike.
        Dim rows = props.ActivityProperties.FindProperties(Function(p) String.Compare(p.Name, "Owner", True) = 0).ToArray()
        ' A single match carrying the metric's caption shows that the name comparison ignored case
        ' and that the default row is gone.
        Assert.Equal("Owner metric", Assert.Single(rows).Caption)
        Assert.True(rows(0).DisplayProperty)
        Assert.Equal(before, props.ActivityProperties.FindProperties(Function(p) True).Count())
    End Sub
End Class
