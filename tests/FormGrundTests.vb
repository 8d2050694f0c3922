''' <summary>
''' Each test shows Form_Grund in a fresh folder holding the shipped configuration files, clicks its
''' buttons and reads the label, the captions and the files it writes. The tests change the working
''' directory, so they stay in one class, which xunit runs one test at a time.
''' </summary>
Public Class FormGrundTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh form for every test, because xunit builds a new instance of this class, and so runs
    ''' this constructor, before each test.
    ''' </summary>
    Private ReadOnly Form As Form_Grund

    Public Sub New()
        ' A random folder name means each test starts with only the two copied configuration
        ' files, which the file count checked later relies on.
        Dim Ordner = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Ordner)
        For Each Datei In {"ObservationConfigSession.txt", "ObservationConfig.txt"}
            ' The configuration files are read from the test output folder, so they must be
            ' deployed next to the test assembly.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Datei), Path.Combine(Ordner, Datei))
        Next
        ' Set before the form is constructed, so every relative path from here on resolves inside
        ' the fresh folder, including the one DataFile returns.
        Environment.CurrentDirectory = Ordner
        Form = New Form_Grund()
        Form.Show()
    End Sub

    ''' <summary>
    ''' xunit calls this after each test, releasing the form before the next test builds its own.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Only direct children of the form are searched, and Single throws when the caption matches no
    ''' group or several, which fails the test.
    ''' </summary>
    Private Function Group(Titel As String) As GroupBox
        Return Form.Controls.OfType(Of GroupBox).Single(Function(g) g.Text = Titel)
    End Function

    Private Function TextOf(Titel As String) As TextBox
        Return Group(Titel).Controls.OfType(Of TextBox).Single()
    End Function

    ''' <summary>
    ''' The alternatives are clicked in the given order, so repeating a name or passing several
    ''' shows how the form treats later clicks in the same group.
    ''' </summary>
    Private Sub Answer(Titel As String, ParamArray Alternativen As String())
        For Each Alternative In Alternativen
            Group(Titel).Controls.OfType(Of Button).Single(Function(b) b.Text = Alternative).PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' SingleOrDefault returns Nothing when no visible button has this prefix, which lets tests
    ''' assert that a message is gone.
    ''' </summary>
    Private Function VisibleButton(Anfang As String) As Button
        Return Form.Controls.OfType(Of Button).SingleOrDefault(Function(b) b.Visible AndAlso b.Text.StartsWith(Anfang))
    End Function

    Private Function Shown() As String
        Return Form.Controls("AktuellerDatensatz").Text
    End Function

    ''' <summary>
    ''' The caption up to its first hyphen, trimmed: "A12.txt - Session Info." and "A12.txt-
    ''' Observation N# 1" both give "A12.txt".
    ''' </summary>
    Private Function DataFile() As String
        Return Shown().Split("-"c)(0).Trim()
    End Function

    Private Function DataLines() As String()
        Return File.ReadAllLines(DataFile())
    End Function

    ''' <summary>
    ''' Answers the two required session groups and moves on to the observation sheet.
    ''' </summary>
    Private Sub StartObservation()
        Answer("Weather", "Sunny")
        Answer("Companions", "None")
        VisibleButton("Continue").PerformClick()
    End Sub

    ''' <summary>
    ''' Gives one valid answer to each required observation group, which later clicks may override.
    ''' </summary>
    Private Sub AnswerObservation()
        Answer("Age group", "Teen")
        Answer("Activity", "Walking")
        Answer("Group", "Alone")
    End Sub

    <Fact>
    Public Sub StartBuildsTheSessionSheet()
        Assert.Matches("^A\d+\.txt - Session Info\.$", Shown())
        Assert.True(Group("Weather").Visible And Group("Companions").Visible)
        Assert.Equal("Name", TextOf("Observer").Text)
        Assert.NotNull(VisibleButton("Continue"))
    End Sub

    <Fact>
    Public Sub SessionSheetWithAChoiceMissingNamesTheLastAndStays()
        ' With nothing answered, the message names Companions, the last missing group, and after
        ' it is answered it names Weather.
        VisibleButton("Continue").PerformClick()
        Assert.Equal("Please answer: Companions", VisibleButton("Please answer").Text)
        Answer("Companions", "Dog")
        VisibleButton("Continue").PerformClick()
        Assert.Equal("Please answer: Weather", VisibleButton("Please answer").Text)
        Assert.True(Group("Weather").Visible)
        ' Only the two configuration files exist, so a blocked Continue writes nothing.
        Assert.Equal(2, Directory.GetFiles(".").Length)
    End Sub

    <Fact>
    Public Sub ContinuingWritesHeaderAndSyntaxAndShowsTheObservationSheet()
        StartObservation()
        Assert.EndsWith(".txt- Observation N# 1", Shown())
        Assert.False(Group("Weather").Visible)
        Assert.True(Group("Age group").Visible)
        Assert.Equal(14, TextOf("Remark").Font.Size)
        Dim Zeilen = DataLines()
        Assert.StartsWith("**Data", Zeilen(0))
        ' A group with several answers gets one column per alternative, while a single-choice
        ' group gets one column, and spaces in names become underscores.
        Assert.Equal("CountNumber;CodeObs;Weather;Companions_None;Companions_Child;Companions_Adult;Companions_Dog;Observer;" &
                     "Age_group;Activity_Walking;Activity_Talking;Activity_Eating;Activity_Phone;Group_Alone;Group_With_child;Group_With_adult;Remark", Zeilen(1))
        Dim Syntax = File.ReadAllText(Path.ChangeExtension(DataFile(), ".sps"))
        Assert.Contains("/FIRSTCASE=3", Syntax)
        Assert.Contains("Companions_Dog Auto", Syntax)
        Assert.Contains("Value labels Weather", Syntax)
        Assert.Contains("1 ""Sunny""", Syntax)
        Assert.Contains("4 ""Senior"" ", Syntax)
        Assert.Contains("* Remark Text.", Syntax)
    End Sub

    <Fact>
    Public Sub SavingAppendsOneLinePerObservationAndResets()
        StartObservation()
        Answer("Age group", "Teen")
        ' The second click on Walking clears it again, which leaves only Talking: 0;1;0;0.
        Answer("Activity", "Walking", "Talking", "Walking")
        Answer("Group", "With child")
        TextOf("Remark").Text = "tall man"
        VisibleButton("Save observation").PerformClick()
        Dim Zeilen = DataLines()
        Assert.Equal(3, Zeilen.Length)
        ' Sunny gives 1, None gives 1;0;0;0, Teen gives 2, Talking gives 0;1;0;0, and With child
        ' gives 0;1;0.
        Assert.Matches("^1;A\d+;1;1;0;0;0;Name;2;0;1;0;0;0;1;0;tall man$", Zeilen(2))
        Assert.Equal(Zeilen(1).Split(";"c).Length, Zeilen(2).Split(";"c).Length)
        Assert.EndsWith("- Observation N# 2", Shown())
        Assert.Equal("Type a remark", TextOf("Remark").Text)
        ' Saving cleared the answers, so a second save reports the missing Group and appends no
        ' line.
        VisibleButton("Save observation").PerformClick()
        Assert.Equal("Please answer: Group", VisibleButton("Please answer").Text)
        Assert.Equal(3, DataLines().Length)
    End Sub

    <Fact>
    Public Sub SessionAnswersFollowTheRulesOfTheirTypes()
        Answer("Weather", "Sunny", "Rain")
        Answer("Companions", "None", "Child", "Dog")
        TextOf("Observer").Text = "Jo"
        VisibleButton("Continue").PerformClick()
        AnswerObservation()
        VisibleButton("Save observation").PerformClick()
        ' Rain replaces Sunny and is written as 3, and clicking Child and Dog clears None, giving
        ' 0;1;0;1.
        Assert.Matches("^1;A\d+;3;0;1;0;1;Jo;", DataLines()(2))
    End Sub

    <Fact>
    Public Sub SingleChoiceKeepsOneAndFirstAlternativeOfType3Excludes()
        StartObservation()
        AnswerObservation()
        ' Clicking Adult twice leaves Age group unanswered, and Alone, the first alternative,
        ' clears With child and With adult.
        Answer("Age group", "Adult", "Adult")
        Answer("Group", "With child", "With adult", "Alone")
        VisibleButton("Save observation").PerformClick()
        Assert.Equal("Please answer: Age group", VisibleButton("Please answer").Text)
        Answer("Age group", "Senior")
        VisibleButton("Save observation").PerformClick()
        Assert.Matches(";4;1;0;0;0;1;0;0;Type a remark$", DataLines()(2))
        AnswerObservation()
        ' With adult clears the Alone set by AnswerObservation, giving 0;0;1 on the second
        ' observation.
        Answer("Group", "With adult")
        VisibleButton("Save observation").PerformClick()
        Assert.Matches("^2;.*;0;0;1;Type a remark$", DataLines()(3))
    End Sub

    <Fact>
    Public Sub ClickingTheMissingMessageDismissesItOnBothSheets()
        VisibleButton("Continue").PerformClick()
        VisibleButton("Please answer").PerformClick()
        Assert.Null(VisibleButton("Please answer"))
        StartObservation()
        VisibleButton("Save observation").PerformClick()
        VisibleButton("Please answer").PerformClick()
        Assert.Null(VisibleButton("Please answer"))
    End Sub

    <Fact>
    Public Sub NoteIsALineOfItsOwnAndTheCountStays()
        StartObservation()
        VisibleButton("Note").PerformClick()
        ' The note box is the only text box placed directly on the form rather than inside a
        ' group.
        Dim Box = Form.Controls.OfType(Of TextBox).Single()
        Assert.True(Box.Visible And Form.Controls.OfType(Of Label).Single(Function(l) l.Text = "Note:").Visible)
        Assert.Equal("", Box.Text)
        Box.Text = "rain started"
        VisibleButton("Save note").PerformClick()
        Assert.False(Box.Visible)
        Assert.NotNull(VisibleButton("Note"))
        ' The note is written as a bare line, and the observation count does not advance.
        Assert.Equal("rain started", DataLines()(2))
        Assert.EndsWith("- Observation N# 1", Shown())
        VisibleButton("Note").PerformClick()
        Assert.Equal("", Box.Text)
    End Sub
End Class
