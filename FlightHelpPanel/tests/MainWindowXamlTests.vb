Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The panel's code reaches its window only through the checked-in connector, so the BAML built from
''' MainWindow.xaml must carry the same connection ids, and the resources the code looks up.
''' </summary>
Public Class MainWindowXamlTests

    Private Shared ReadOnly PanelFolder As String = FindPanelFolder()

    Private Shared Function FindPanelFolder() As String
        Dim Folder As New DirectoryInfo(AppContext.BaseDirectory)
        Do Until File.Exists(Path.Combine(Folder.FullName, "FlightHelpPanel.slnx"))
            Folder = Folder.Parent
        Loop
        Return Path.Combine(Folder.FullName, "FlightHelpPanel", "src")
    End Function

    ''' <summary>
    ''' Each connection id of a Connect method with the statements of its block, spacing and namespace
    ''' prefixes dropped: the field, the element type, the events and their handlers.
    ''' </summary>
    Private Shared Function Connections(ByVal Code As String) As Dictionary(Of Integer, String)
        Dim Result As New Dictionary(Of Integer, String)
        For Each Block As Match In Regex.Matches(Code, "If \(connectionId = (\d+)\) Then(.*?)\bReturn\b", RegexOptions.Singleline)
            Dim Statements = Block.Groups(2).Value.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(Line) Regex.Replace(Line, "\s+", "").Replace("Global.", "").Replace("FlightHelpPanel.", "")).
                Where(Function(Line) Line <> "" AndAlso Not Line.StartsWith("#"))
            Result(CInt(Block.Groups(1).Value)) = Block.Groups(1).Value & ": " & String.Join(" ", Statements)
        Next
        Return Result
    End Function

    <Fact>
    Public Sub GeneratedConnectMatchesTheCheckedInConnector()
        Dim Generated As String = Directory.GetFiles(Path.Combine(PanelFolder, "obj"), "MainWindow.g.vb", SearchOption.AllDirectories).
            OrderByDescending(Function(FileName) File.GetLastWriteTimeUtc(FileName)).First()
        Dim Expected = Connections(File.ReadAllText(Path.Combine(PanelFolder, "MainWindow.xaml.Designer.vb")))
        Dim Actual = Connections(File.ReadAllText(Generated))

        Assert.Equal(129, Expected.Count)
        For Each Id As Integer In Expected.Keys
            Assert.Equal(Expected(Id), If(Actual.ContainsKey(Id), Actual(Id), Id & ": missing"))
        Next
        Assert.Equal(Expected.Count, Actual.Count)
    End Sub

    <Fact>
    Public Sub EveryResourceTheCodeLooksUpIsDefined()
        Dim Xaml As String = File.ReadAllText(Path.Combine(PanelFolder, "MainWindow.xaml"))
        Dim Keys = Directory.GetFiles(PanelFolder, "*.vb").
            SelectMany(Function(FileName) Regex.Matches(File.ReadAllText(FileName), "FindResource\(""([^""]+)""\)")).
            Select(Function(Found) Found.Groups(1).Value).Distinct().ToList()

        Assert.NotEmpty(Keys)
        For Each Key As String In Keys
            Assert.Contains("x:Key=""" & Key & """", Xaml)
        Next
    End Sub

End Class
