''' <summary>
''' Plays Form1 as a player does: clicks its buttons and reads the board and the list.
''' The board is random, so every test reads it from the buttons' texts.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own form and
    ''' its own random board, and Dispose closes it afterwards.
    ''' </summary>
    Private ReadOnly form As New Form1()

    Public Sub New()
        ' The form is shown because a control's Visible reads False while its parent is hidden,
        ' and the tests assert on Visible.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Function Find(ByVal name As String) As Control
        ' The search takes in nested containers. Index 0 throws when no control has the name, so a
        ' renamed control fails the test at once.
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Sub Click(ByVal name As String)
        CType(Find(name), Button).PerformClick()
    End Sub

    ''' <summary>Squares are (row, column), both 0 to 8, as in Form1.</summary>
    Private Function Square(ByVal position() As Integer) As Button
        ' The row becomes a 1-based digit and the column a letter, so {2, 3} finds "btn3D".
        Return CType(Find("btn" & (position(0) + 1) & "ABCDEFGHI"(position(1))), Button)
    End Function

    Private Function Value(ByVal position() As Integer) As Integer
        Return CInt(Square(position).Text)
    End Function

    Private Function AllSquares() As IEnumerable(Of Integer())
        ' Index i becomes row i \ 9 and column i Mod 9, so 40 gives the centre {4, 4}.
        Return Enumerable.Range(0, 81).Select(Function(i) New Integer() {i \ 9, i Mod 9})
    End Function

    Private Function BoardPoints() As Integer
        ' Math.Max drops the negative marker squares (-1 for the marker, -2 for the final square)
        ' from the total.
        Return AllSquares().Sum(Function(p) Math.Max(Value(p), 0))
    End Function

    Private Function Marker() As Integer()
        ' Single throws unless exactly one square shows -1.
        Return AllSquares().Single(Function(p) Value(p) = -1)
    End Function

    Private Function NumberedNeighbours(ByVal position() As Integer) As IEnumerable(Of Integer())
        ' The board bounds are all checked before AndAlso lets Value read the square, so no button
        ' off the board is looked up.
        Return {New Integer() {-1, 0}, New Integer() {1, 0}, New Integer() {0, -1}, New Integer() {0, 1}} _
            .Select(Function(d) New Integer() {position(0) + d(0), position(1) + d(1)}) _
            .Where(Function(p) p(0) >= 0 And p(0) <= 8 And p(1) >= 0 And p(1) <= 8 AndAlso Value(p) > 0)
    End Function

    ''' <summary>A numbered neighbour of the marker, where possible one from which play goes on.</summary>
    Private Function NextMove() As Integer()
        Dim choices = NumberedNeighbours(Marker()).ToList()
        ' A move that still has a numbered neighbour is preferred, so games are not cut short. If
        ' there is none, First throws when the marker has no numbered neighbour at all.
        Return If(choices.FirstOrDefault(Function(p) NumberedNeighbours(p).Any()), choices.First())
    End Function

    Private Function Lines() As String()
        Return CType(Find("lstGameText"), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    Private Function Score(ByVal player As Integer) As Integer
        ' The last line starting with "Player n: " gives the score as its final word, so "Player
        ' 2: 7" gives 7.
        Return CInt(Lines().Last(Function(line) line.StartsWith("Player " & player & ": ")).Split(" "c).Last())
    End Function

    ''' <summary>Plays a 2-player game to its end, and gives the points each side took.</summary>
    Private Function PlayTwoPlayerGame() As Integer()
        Dim taken() As Integer = {0, 0}
        Click("btn2player")
        ' No game lasts more than 81 turns. The end text is checked first because NextMove throws
        ' once no move is left.
        For turn = 0 To 80
            If Lines()(0) = "There are no more possible moves." Then Exit For
            Dim target = NextMove()
            ' Even turns are player one's, so taken(0) collects their squares.
            taken(turn Mod 2) += Value(target)
            Square(target).PerformClick()
        Next
        Return taken
    End Function

    <Fact>
    Public Sub StartShowsTheRulesAndTheModeButtonsWithTheBoardHidden()
        Assert.Equal("This is a strategy game with a simple premise.  You must", Lines()(0))
        Assert.Equal("Player one's turn", Lines().Last())
        Assert.All({"btn0player", "btn1player", "btn2player"}, Sub(name) Assert.True(Find(name).Visible))
        Assert.False(Find("BoardBox").Visible)
        Assert.Equal({4, 4}, Marker())
    End Sub

    <Fact>
    Public Sub ZeroPlayersLetsTheComputerPlayBothSidesToTheEnd()
        Dim before = BoardPoints()
        Click("btn0player")

        Assert.True(Find("BoardBox").Visible)
        Assert.Equal("There are no more possible moves.", Lines()(0))
        ' Every point removed from the board must appear in one of the two scores.
        Assert.Equal(before - BoardPoints(), Score(1) + Score(2))
    End Sub

    <Fact>
    Public Sub ZeroPlayersEndAtOnceWhenNoSquareNextToTheMarkerShowsANumber()
        ' Reflection reaches the private layout array. The zeroes written through it go into the
        ' form's own board before the game starts.
        Dim board = CType(GetType(Form1).GetField("currentNumberLayout", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Integer(,))
        For Each neighbour In NumberedNeighbours(Marker())
            board(neighbour(0), neighbour(1)) = 0
        Next
        Click("btn0player")

        Assert.Equal("There are no more possible moves.", Lines()(0))
        Assert.Equal({0, 0}, {Score(1), Score(2)})
    End Sub

    <Fact>
    Public Sub OnePlayerMoveIsAnsweredByTheComputer()
        Click("btn1player")
        Dim target = NextMove()
        Dim points = Value(target)
        ' The keys are row * 9 + column, so {3, 5} becomes 32. Each possible reply's value is
        ' recorded before the click changes the squares.
        Dim answers = NumberedNeighbours(target).ToDictionary(Function(p) p(0) * 9 + p(1), Function(p) Value(p))
        Square(target).PerformClick()

        Dim computer = Marker()
        Assert.Equal(points, Score(1))
        ' The computer must score exactly the value of the square it moved to.
        Assert.Equal(answers(computer(0) * 9 + computer(1)), Score(2))
        Assert.Equal("Player One's Turn", Lines()(0))
    End Sub

    <Fact>
    Public Sub TwoPlayersTakeTurnsAndScoreTheirSquares()
        Click("btn2player")
        Dim scores() As Integer = {0, 0}
        For Each turn In {"Player Two's Turn", "Player One's Turn"}
            Dim start = Marker()
            Dim target = NextMove()
            ' "Player Two's Turn" is shown after player one has moved, so that move's points go to
            ' index 0.
            scores(If(turn = "Player Two's Turn", 0, 1)) = Value(target)
            Square(target).PerformClick()

            Assert.Equal({turn, "", "Player 1: " & scores(0), "Player 2: " & scores(1)}, Lines())
            ' The square the marker left is zeroed and the marker stands on the target.
            Assert.Equal(0, Value(start))
            Assert.Equal(target, Marker())
        Next
    End Sub

    <Fact>
    Public Sub RefusedMovesLeaveScoresAndTurnAsTheyWere()
        Dim refused() As String = {"Please select a button one space from your starting", "position that shows a number", " ",
                                   "Player One's Turn", ""}
        Click("btn1player")
        ' {4, 6} is two columns away and {3, 3} is diagonal, so neither is one step from the start
        ' at {4, 4}.
        For Each notNext In {New Integer() {4, 6}, New Integer() {3, 3}}
            Square(notNext).PerformClick()
            Assert.Equal(refused.Concat({"Player 1: 0", "Player 2: 0"}), Lines())
        Next

        Dim left = NextMove()
        Square(left).PerformClick()
        Dim scores = {"Player 1: " & Score(1), "Player 2: " & Score(2)}
        ' The square player one left is dead, and lies next to where the computer moved.
        Square(left).PerformClick()
        Assert.Equal(refused.Concat(scores), Lines())
    End Sub

    <Fact>
    Public Sub GameOverShowsTheScoresAndIgnoresFurtherClicks()
        Dim taken = PlayTwoPlayerGame()
        ' The marker's final square shows -2.
        Dim last = AllSquares().Single(Function(p) Value(p) = -2)
        Dim ending() As String = {"There are no more possible moves.", "Thanks for playing.", "",
            "Made by Sam Reed, www.reedgames.example", "", "Player 1: " & taken(0), "Player 2: " & taken(1), "",
            "Click HERE to play again."}
        Assert.Equal(ending, Lines())
        Assert.Equal(Color.Red, Square(last).BackColor)

        ' Mod 9 wraps the column, so a marker in column 8 clicks column 0 of the same row. The
        ' unchanged text shows the click was ignored.
        Square(New Integer() {last(0), (last(1) + 1) Mod 9}).PerformClick()
        Assert.Equal(ending, Lines())
    End Sub

    <Fact>
    Public Sub PlayAgainStartsANewGameAtNoughtToNought()
        PlayTwoPlayerGame()
        ' Selecting an item in the list starts a new game, as the asserts below check.
        CType(Find("lstGameText"), ListBox).SelectedIndex = 0

        Assert.All({"btn0player", "btn1player", "btn2player"}, Sub(name) Assert.True(Find(name).Visible))
        Assert.False(Find("BoardBox").Visible)
        Assert.Equal("Player one's turn", Lines().Last())
        Assert.Equal({4, 4}, Marker())

        Click("btn2player")
        Dim target = NextMove()
        Dim points = Value(target)
        Square(target).PerformClick()
        ' Player two shows 0, so the scores from the earlier game are not carried over.
        Assert.Equal({"Player Two's Turn", "", "Player 1: " & points, "Player 2: 0"}, Lines())
    End Sub
End Class
