<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays Furufroog as the host does: New App, Plugin.Start, clicks and waits, reading the screen.
''' </summary>
Public Class GameTests
    ''' <summary>
    ''' Fifteen presses, each a stone index from 0 to 6, that take the board from BBBVGGG to
    ''' GGGVBBB; TheWinningMoveShowsTheEndMessage checks that the end message shows only after the
    ''' fifteenth.
    ''' </summary>
    Private Shared ReadOnly Solution As Integer() = {2, 4, 5, 3, 1, 0, 2, 4, 6, 5, 3, 1, 2, 4, 3}
    Private App As App
    ''' <summary>
    ''' Elements from the most recent Screen call, in line order, so a line's index in that text
    ''' picks its element; Press and the Reset test call Screen first so this list matches what they
    ''' search.
    ''' </summary>
    Private Drawn As List(Of UIElement)

    ''' <summary>
    ''' Plugin.Start empties the shared dispatcher queue and sets its clock to zero, so timers and
    ''' storyboards left over from another test's App never fire here.
    ''' </summary>
    Public Sub New()
        Start()
    End Sub

    Private Sub Start()
        App = New App
        Plugin.Start(App)
    End Sub

    Private Function Screen() As String
        Dim Writer As New IO.StringWriter
        Drawn = Plugin.Draw(Writer)
        Return Writer.ToString
    End Function

    ''' <summary>
    ''' The stones as the screen shows them: B and G for the frogs' strips, V for the lily pad.
    ''' </summary>
    Private Function Board() As String
        ' Stones whose strip the regex does not match stay "-".
        Dim Stones As Char() = "-------".ToCharArray
        ' Each stone is 96 wide, so its index is Canvas.Left \ 96: Left=192 with an image path
        ' starting "/img/b" sets Stones(2) to "B", and a path starting with n marks the lily pad.
        For Each Stone As Match In Regex.Matches(Screen(), "(?:Anim|nenu) Canvas\.Left=(\d+)[^/]*/img/(\w)")
            Stones(CInt(Stone.Groups(1).Value) \ 96) = If(Stone.Groups(2).Value = "n", "V"c, Char.ToUpper(Stone.Groups(2).Value(0)))
        Next
        Return New String(Stones)
    End Function

    Private Sub Press(ByVal Stone As Integer)
        Dim Lines As String() = Screen().Split(ControlChars.Lf)
        ' Stone 2 looks for "Anim Canvas.Left=192"; if no line matches, FindIndex gives -1 and
        ' Drawn(-1) throws.
        Plugin.Click(Drawn(Array.FindIndex(Lines, Function(Line) Line.Contains("Anim Canvas.Left=" & 96 * Stone))))
    End Sub

    Private Sub Play(ByVal ParamArray Stones As Integer())
        For Each Stone As Integer In Stones
            Press(Stone)
            ' One second lets the move's animations finish before the next press.
            Plugin.Wait(1000)
        Next
    End Sub

    <Fact>
    Public Sub StartLaysTheBoard()
        Assert.IsType(Of MainPage)(App.RootVisual)
        Assert.Equal("BBBVGGG", Board())
        Assert.DoesNotContain("EndTbk", Screen())
        Assert.Contains("Button Canvas.Left=672 [Reset]", Screen())
    End Sub

    <Fact>
    Public Sub FrogsStepOntoTheEmptyStone()
        Play(2)
        Assert.Equal("BBVBGGG", Board())
        Assert.Contains("Anim Canvas.Left=288 Canvas.Top=0", Screen())
        Assert.Contains("croak.mp3 playing", Screen())
        Start()
        Play(4)
        Assert.Equal("BBBGVGG", Board())
    End Sub

    <Fact>
    Public Sub FrogsJumpTwoStones()
        Play(2, 4)
        Assert.Equal("BBGBVGG", Board())
        Assert.Contains("greenjump.png", Screen())
        Play(5, 3)
        Assert.Equal("BBGVGBG", Board())
        Assert.Contains("brownjump.png", Screen())
    End Sub

    <Fact>
    Public Sub BlockedFrogsAndClicksDuringAMoveChangeNothing()
        Assert.DoesNotContain("playing", Screen())
        Play(0)
        Assert.Equal("BBBVGGG", Board())
        Assert.Contains("playing", Screen())
        ' Press(4) comes while the frog from Press(2) is still moving, so after the wait only the
        ' first move shows.
        Press(2)
        Press(4)
        Plugin.Wait(1000)
        Assert.Equal("BBVBGGG", Board())
    End Sub

    <Fact>
    Public Sub TheWinningMoveShowsTheEndMessage()
        Play(Solution.Take(14).ToArray)
        Assert.DoesNotContain("EndTbk", Screen())
        Play(Solution.Last)
        Assert.Equal("GGGVBBB", Board())
        Assert.Contains("EndTbk", Screen())
    End Sub

    <Fact>
    Public Sub ResetLaysTheStartBoardAgain()
        Play(Solution)
        Screen()
        ' Reset is the only Button drawn, so Single finds it.
        Plugin.Click(Drawn.OfType(Of Button).Single)
        Assert.Equal("BBBVGGG", Board())
        Assert.DoesNotContain("EndTbk", Screen())
        Play(2)
        Assert.Equal("BBVBGGG", Board())
    End Sub

    <Fact>
    Public Sub AnimPlaysItsStripOnce()
        ' Four frames of 96 at 50 ms: each tick moves the strip on by 96 until 288, then it
        ' returns to 0 and stays there, so the strip plays only once.
        Dim Frog As New Anim With {.Size = 96, .FrameNumber = 4, .Interval = 50}
        Dim Strip As ScrollViewer = Frog.Content
        Frog.Animated = True
        For Each Offset As Double In {96, 192, 288, 0, 0}
            Plugin.Wait(50)
            Assert.Equal(Offset, Strip.HorizontalOffset)
        Next
    End Sub

    <Fact>
    Public Sub UnhandledErrorsAreReportedToTheHostingPage()
        Dim Page As New IO.StringWriter
        Plugin.Output = Page
        ' BeginInvoke queues the throw with no delay, and Wait(0) runs it through Plugin.Run to
        ' the app's UnhandledException handler; the expected text shows the double quotes turned
        ' into single ones, and the moves after it show the game still plays.
        Deployment.Current.Dispatcher.BeginInvoke(New Action(Sub() Throw New InvalidOperationException("the ""pond"" is dry")))
        Plugin.Wait(0)
        Assert.StartsWith("throw new Error(""Unhandled Error in Silverlight Application the 'pond' is dry", Page.ToString)
        Play(2)
        Assert.Equal("BBVBGGG", Board())
    End Sub
End Class
