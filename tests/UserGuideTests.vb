''' <summary>
''' WPF does not run here, so these read the program's files: the pictures that the topics load,
''' and the storyboards and hyperlinks of the view that the handlers rely on.
''' </summary>
Public Class UserGuideTests

    Private Shared ReadOnly Source As String = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "src")
    Private Shared ReadOnly Wpf As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml/presentation"
    Private Shared ReadOnly Xaml As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"

    ''' <summary>
    ''' The view's elements of one kind, once they are checked to be exactly the parts of that type
    ''' that UserGuide.xaml.vb declares: a declared part missing from the view stays Nothing.
    ''' </summary>
    Private Shared Function InView(ByVal element As String, ByVal type As String) As List(Of XElement)
        Dim elements = XDocument.Load(Path.Combine(Source, "UserGuide.xaml")).Descendants(Wpf + element).ToList()
        Dim code = File.ReadAllText(Path.Combine(Source, "UserGuide.xaml.vb"))
        Dim declared = Regex.Matches(code, "Friend WithEvents (\w+) As " & Regex.Escape(type) & "\r?\n").Select(Function(m) m.Groups(1).Value)
        Assert.Equal(declared.OrderBy(Function(n) n), elements.Select(Function(e) e.Attribute(Xaml + "Name").Value).OrderBy(Function(n) n))
        Return elements
    End Function

    <Fact>
    Public Sub EveryPictureThatATopicLoadsIsInImages()
        Dim names = Directory.GetFiles(Source, "UserGuide*.xaml.vb").Where(Function(f) Not f.EndsWith("UserGuide.Sections.xaml.vb")).SelectMany(Function(f) Regex.Matches(File.ReadAllText(f), "Images/\w+\.png")).Select(Function(m) m.Value).Distinct().ToList()
        Assert.NotEmpty(names)
        Assert.All(names, Sub(name) Assert.True(File.Exists(Path.Combine(Source, name)), name))
    End Sub

    <Fact>
    Public Sub EveryStoryboardStartsOnItsKeyAndEndsInTheHandlerOfItsBranch()
        For Each board In InView("Storyboard", "System.Windows.Media.Animation.Storyboard")
            Dim name As String = board.Attribute(Xaml + "Name").Value
            ' TranslateQL: Q is the key, L the branch.
            Assert.Equal("Button" & Char.ToLower(name(9)), board.Ancestors(Wpf + "Button").Single().Attribute(Xaml + "Name").Value)
            Assert.Equal("ButtonBase.Click", board.Ancestors(Wpf + "EventTrigger").Single().Attribute("RoutedEvent")?.Value)
            Assert.Equal("DoubleAnimation" & name.Last() & "_Completed", board.Element(Wpf + "DoubleAnimation").Attribute("Completed")?.Value)
        Next
    End Sub

    <Fact>
    Public Sub EveryHyperlinkHasAnAbsoluteAddressAndAHandler()
        For Each link In InView("Hyperlink", "System.Windows.Documents.Hyperlink")
            Dim address As Uri = Nothing
            Assert.True(Uri.TryCreate(link.Attribute("NavigateUri")?.Value, UriKind.Absolute, address), link.ToString())
            Assert.False(String.IsNullOrEmpty(link.Attribute("RequestNavigate")?.Value), link.ToString())
        Next
    End Sub

End Class
