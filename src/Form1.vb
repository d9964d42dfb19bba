Imports System.Threading
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Holds the AI for the game and the game logic.
    'Version 1.02
    Dim playerOneHuman As Boolean = False
    Dim playerTwoHuman As Boolean = False
    Dim playerOneScore As Integer = 0
    Dim playerTwoScore As Integer = 0
    Dim gameOver As Boolean = False
    ''' <summary>
    ''' Positions are (row, column), both 0 to 8.
    ''' </summary>
    Dim currentPosition() As Integer = {4, 4}
    Dim intendedPosition() As Integer = {1, 0}
    Dim intendedPositionChange As Boolean = False
    Dim firstPlayerTurn As Boolean = True

    ''' <summary>
    ''' Square values mean: -1 is the marker, -2 is the marker after game over, 0 is dead or used,
    ''' and 1 to 9 are points. The designer's numbers are replaced as soon as the grid is filled.
    ''' </summary>
    Dim currentNumberLayout(,) As Integer = {{1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}, _
                                              {1, 2, 3, 4, 5, 6, 7, 8, 9}}
    ''' <summary>
    ''' Row 0 holds the minimum row and column, and row 1 holds the maximum.
    ''' </summary>
    Dim boardGameBounds(,) As Integer = {{0, 0}, {8, 8}}


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put the Random seed into the numbers.
        Call randomize()
        'Declare the marker's position
        currentPosition(0) = 4
        currentPosition(1) = 4
        'As it's the first, position this thing right in the center.
        currentNumberLayout(currentPosition(0), currentPosition(1)) = -1  'Startup value.

        'Let the user know what's going on, as it's the first play.
        lstGameText.Items.Add("This is a strategy game with a simple premise.  You must")
        lstGameText.Items.Add("collect more points than your opponent.  There is a marker")
        lstGameText.Items.Add("in the middle of the board, colored green.  That is the focus")
        lstGameText.Items.Add("of the game.  The first player may click on a square next to")
        lstGameText.Items.Add("that.  That first player will get the points from the square")
        lstGameText.Items.Add("that was just clicked.  The green marker is moved to the")
        lstGameText.Items.Add("square that was just selected.  From that position, the ")
        lstGameText.Items.Add("Second player may choose a new square to select.  Each")
        lstGameText.Items.Add("player continues until neither player can click on a button")
        lstGameText.Items.Add("adjacent to the green marker.  The person with the most")
        lstGameText.Items.Add("points at that time wins.")
        lstGameText.Items.Add("")
        lstGameText.Items.Add("Made by Sam Reed, www.reedgames.example")
        lstGameText.Items.Add("Last edited: April 2, 2006")
        lstGameText.Items.Add("")
        lstGameText.Items.Add("Player one's turn")

        bindGrid()
        ' The board stays hidden until a player-count button is chosen.
        Me.BoardBox.Visible = False

    End Sub
    Private Sub playGame()

        Call playGameLogic()
        Call bindGrid()
        ' computerMove does nothing unless the side now to move is computer controlled. With two
        ' humans, play simply waits for the next click.
        If Me.gameOver = True Then
        Else
            Call computerMove()
        End If
    End Sub
    Private Sub playGameLogic()
        'Hold code for each round, from the turn to see if there's another move to be done.

        'Clear the listbox first.
        lstGameText.Items.Clear()
        'A new board can leave the first side with no numbered square next to the marker.
        checkGameOver()

        If Me.gameOver = False Then
            Call bindGrid()
            'Turn is over, check if game is over.

            If Me.intendedPositionChange = True Then

                'Make sure that the change is valid, and then make the change.
                If Me.validatePosition(Me.currentPosition(0), Me.currentPosition(1), Me.intendedPosition(0), Me.intendedPosition(1)) = True Then
                    'OK it's valid.

                    'The position is valid, move the piece.
                    'Note that a -1 indicates the piece that is currently selected.
                    movePiece()

                    'Toggle the player.
                    togglePlayer()

                    'It's over between players, we're still going.
                    checkGameOver()

                Else
                    'Before we start, let the user know where they can click.
                    lstGameText.Items.Add("Please select a button one space from your starting")
                    lstGameText.Items.Add("position that shows a number")
                    lstGameText.Items.Add(" ")


                End If

                'Done with the animal.  Set it back.
                Me.intendedPositionChange = False

            Else

            End If


            Call DeclarePlayerTurn()

            'After the button is done, show the current state of the game.
            lstGameText.Items.Add("")
            lstGameText.Items.Add("Player 1: " & CStr(playerOneScore))
            lstGameText.Items.Add("Player 2: " & CStr(playerTwoScore))


            'Chart the board.
            Call bindGrid()
        End If


        If Me.gameOver = True Then
            'Thanks for playing, you can click here to play again.
            Me.lstGameText.Items.Clear()
            lstGameText.Items.Add("There are no more possible moves.")
            lstGameText.Items.Add("Thanks for playing.")
            ' -2 marks the final marker position. bindGrid paints it red on red. The next new game
            ' overwrites it when randomize refills the grid.
            Me.currentNumberLayout(Me.currentPosition(0), Me.currentPosition(1)) = -2
            'The game is over.  Show who won.
            Me.lstGameText.Items.Add("")
            lstGameText.Items.Add("Made by Sam Reed, www.reedgames.example")
            lstGameText.Items.Add("")
            lstGameText.Items.Add("Player 1: " & CStr(playerOneScore))
            lstGameText.Items.Add("Player 2: " & CStr(playerTwoScore))
            Me.lstGameText.Items.Add("")
            lstGameText.Items.Add("Click HERE to play again.")
        Else
            'The game is just starting.
        End If

    End Sub
    Private Sub movePiece()

        'Add points for the player, depending on who's turn it is.
        If (Me.firstPlayerTurn) Then
            ' Points are added before the square is overwritten with -1. Reversing these steps
            ' would score -1.
            Me.playerOneScore = Me.playerOneScore + Me.currentNumberLayout(intendedPosition(0), intendedPosition(1))
        Else
            Me.playerTwoScore = Me.playerTwoScore + Me.currentNumberLayout(intendedPosition(0), intendedPosition(1))
        End If


        'move it for real
        Me.currentNumberLayout(currentPosition(0), currentPosition(1)) = 0 'Old spot is now dead space.
        ' The old square becomes 0 before the new one becomes -1. This leaves exactly one marker
        ' on the board.
        Me.currentNumberLayout(intendedPosition(0), intendedPosition(1)) = -1 'New spot is now active.
        Me.currentPosition(0) = intendedPosition(0)
        Me.currentPosition(1) = intendedPosition(1)

    End Sub
    Private Sub togglePlayer()

        'Switch players.
        If Me.firstPlayerTurn = True Then
            Me.firstPlayerTurn = False
        Else
            Me.firstPlayerTurn = True
        End If

    End Sub
    Private Sub checkGameOver()

        Dim totalPoints As Integer = 0
        'Check if the game is over, simple adding of four points.
        'This will also make the points show up when the computer gets it outta bounds.

        'If a space is blank, it has a 0 score.
        If Me.currentPosition(0) - 1 >= 0 Then
            totalPoints = totalPoints + Me.currentNumberLayout(Me.currentPosition(0) - 1, Me.currentPosition(1))
        End If
        If Me.currentPosition(0) + 1 <= 8 Then
            totalPoints = totalPoints + Me.currentNumberLayout(Me.currentPosition(0) + 1, Me.currentPosition(1))
        End If
        If Me.currentPosition(1) - 1 >= 0 Then
            totalPoints = totalPoints + Me.currentNumberLayout(Me.currentPosition(0), Me.currentPosition(1) - 1)
        End If
        If Me.currentPosition(1) + 1 <= 8 Then
            totalPoints = totalPoints + Me.currentNumberLayout(Me.currentPosition(0), Me.currentPosition(1) + 1)
        End If

        ' The game ends when the side about to move has no numbered neighbour. The other side
        ' never gets another turn.
        If totalPoints = 0 Then
            'Both players could not go.
            Me.gameOver = True
        End If

    End Sub
    Private Sub DeclarePlayerTurn()

        'Show who's turn it is, and how many points each player has.
        If firstPlayerTurn = True Then
            Me.lstGameText.Items.Add("Player One's Turn")
        Else
            Me.lstGameText.Items.Add("Player Two's Turn")
        End If


    End Sub

    Private Function validatePosition(ByVal firstPositionX As Integer, ByVal firstPositionY As Integer, ByVal secondPositionX As Integer, ByVal secondPositionY As Integer) As Boolean

        ' The bounds test comes first, so the array is only indexed inside the board.
        If secondPositionX >= Me.boardGameBounds(0, 0) And secondPositionX <= Me.boardGameBounds(1, 0) And secondPositionY >= Me.boardGameBounds(0, 1) And secondPositionY <= Me.boardGameBounds(1, 1) Then
            'Check if the position is next to (but not over) the current position.
            'If it is, return true.
            If firstPositionX = secondPositionX + 1 And firstPositionY = secondPositionY And currentNumberLayout(secondPositionX, secondPositionY) > 0 Then
                Return True
            ElseIf firstPositionX = secondPositionX - 1 And firstPositionY = secondPositionY And currentNumberLayout(secondPositionX, secondPositionY) > 0 Then
                Return True
            ElseIf firstPositionY = secondPositionY + 1 And firstPositionX = secondPositionX And currentNumberLayout(secondPositionX, secondPositionY) > 0 Then
                Return True
            ElseIf firstPositionY = secondPositionY - 1 And firstPositionX = secondPositionX And currentNumberLayout(secondPositionX, secondPositionY) > 0 Then
                Return True
            End If
        End If
        'The position is not valid.
        Return False
    End Function

    Private Sub randomize()
        'Fill the grid with random numbers.
        Dim i As Integer
        Dim rnd As New Random
        Const FIELD_SIZE As Integer = 80
        i = 0


        'Loop through the board until there are no more blank fields
        For i = 0 To FIELD_SIZE

            'Fill all squares with numbers.
            Me.currentNumberLayout(i \ 9, i Mod 9) = rnd.Next(0, 10)

        Next i

    End Sub
    Private Sub bindGrid()
        'Now objectify it into a visual grid.
        Me.btn1A.Text = CStr(currentNumberLayout(0, 0))
        Me.btn1B.Text = CStr(currentNumberLayout(0, 1))
        Me.btn1C.Text = CStr(currentNumberLayout(0, 2))
        Me.btn1D.Text = CStr(currentNumberLayout(0, 3))
        Me.btn1E.Text = CStr(currentNumberLayout(0, 4))
        Me.Btn1F.Text = CStr(currentNumberLayout(0, 5))
        Me.btn1G.Text = CStr(currentNumberLayout(0, 6))
        Me.btn1H.Text = CStr(currentNumberLayout(0, 7))
        Me.btn1I.Text = CStr(currentNumberLayout(0, 8))
        Me.btn2A.Text = CStr(currentNumberLayout(1, 0))
        Me.btn2B.Text = CStr(currentNumberLayout(1, 1))
        Me.btn2C.Text = CStr(currentNumberLayout(1, 2))
        Me.btn2D.Text = CStr(currentNumberLayout(1, 3))
        Me.btn2E.Text = CStr(currentNumberLayout(1, 4))
        Me.btn2F.Text = CStr(currentNumberLayout(1, 5))
        Me.btn2G.Text = CStr(currentNumberLayout(1, 6))
        Me.btn2H.Text = CStr(currentNumberLayout(1, 7))
        Me.btn2I.Text = CStr(currentNumberLayout(1, 8))
        Me.btn3A.Text = CStr(currentNumberLayout(2, 0))
        Me.btn3B.Text = CStr(currentNumberLayout(2, 1))
        Me.btn3C.Text = CStr(currentNumberLayout(2, 2))
        Me.btn3D.Text = CStr(currentNumberLayout(2, 3))
        Me.btn3E.Text = CStr(currentNumberLayout(2, 4))
        Me.btn3F.Text = CStr(currentNumberLayout(2, 5))
        Me.btn3G.Text = CStr(currentNumberLayout(2, 6))
        Me.btn3H.Text = CStr(currentNumberLayout(2, 7))
        Me.btn3I.Text = CStr(currentNumberLayout(2, 8))
        Me.btn4A.Text = CStr(currentNumberLayout(3, 0))
        Me.btn4B.Text = CStr(currentNumberLayout(3, 1))
        Me.btn4C.Text = CStr(currentNumberLayout(3, 2))
        Me.btn4D.Text = CStr(currentNumberLayout(3, 3))
        Me.btn4E.Text = CStr(currentNumberLayout(3, 4))
        Me.btn4F.Text = CStr(currentNumberLayout(3, 5))
        Me.btn4G.Text = CStr(currentNumberLayout(3, 6))
        Me.btn4H.Text = CStr(currentNumberLayout(3, 7))
        Me.btn4I.Text = CStr(currentNumberLayout(3, 8))
        Me.btn5A.Text = CStr(currentNumberLayout(4, 0))
        Me.btn5B.Text = CStr(currentNumberLayout(4, 1))
        Me.btn5C.Text = CStr(currentNumberLayout(4, 2))
        Me.btn5D.Text = CStr(currentNumberLayout(4, 3))
        Me.btn5E.Text = CStr(currentNumberLayout(4, 4))
        Me.btn5F.Text = CStr(currentNumberLayout(4, 5))
        Me.btn5G.Text = CStr(currentNumberLayout(4, 6))
        Me.btn5H.Text = CStr(currentNumberLayout(4, 7))
        Me.btn5I.Text = CStr(currentNumberLayout(4, 8))
        Me.btn6A.Text = CStr(currentNumberLayout(5, 0))
        Me.btn6B.Text = CStr(currentNumberLayout(5, 1))
        Me.btn6C.Text = CStr(currentNumberLayout(5, 2))
        Me.btn6D.Text = CStr(currentNumberLayout(5, 3))
        Me.btn6E.Text = CStr(currentNumberLayout(5, 4))
        Me.btn6F.Text = CStr(currentNumberLayout(5, 5))
        Me.btn6G.Text = CStr(currentNumberLayout(5, 6))
        Me.btn6H.Text = CStr(currentNumberLayout(5, 7))
        Me.btn6I.Text = CStr(currentNumberLayout(5, 8))
        Me.btn7A.Text = CStr(currentNumberLayout(6, 0))
        Me.btn7B.Text = CStr(currentNumberLayout(6, 1))
        Me.btn7C.Text = CStr(currentNumberLayout(6, 2))
        Me.btn7D.Text = CStr(currentNumberLayout(6, 3))
        Me.btn7E.Text = CStr(currentNumberLayout(6, 4))
        Me.btn7F.Text = CStr(currentNumberLayout(6, 5))
        Me.btn7G.Text = CStr(currentNumberLayout(6, 6))
        Me.btn7H.Text = CStr(currentNumberLayout(6, 7))
        Me.btn7I.Text = CStr(currentNumberLayout(6, 8))
        Me.btn8A.Text = CStr(currentNumberLayout(7, 0))
        Me.btn8B.Text = CStr(currentNumberLayout(7, 1))
        Me.btn8C.Text = CStr(currentNumberLayout(7, 2))
        Me.btn8D.Text = CStr(currentNumberLayout(7, 3))
        Me.btn8E.Text = CStr(currentNumberLayout(7, 4))
        Me.btn8F.Text = CStr(currentNumberLayout(7, 5))
        Me.btn8G.Text = CStr(currentNumberLayout(7, 6))
        Me.btn8H.Text = CStr(currentNumberLayout(7, 7))
        Me.btn8I.Text = CStr(currentNumberLayout(7, 8))
        Me.btn9A.Text = CStr(currentNumberLayout(8, 0))
        Me.btn9B.Text = CStr(currentNumberLayout(8, 1))
        Me.btn9C.Text = CStr(currentNumberLayout(8, 2))
        Me.btn9D.Text = CStr(currentNumberLayout(8, 3))
        Me.btn9E.Text = CStr(currentNumberLayout(8, 4))
        Me.btn9F.Text = CStr(currentNumberLayout(8, 5))
        Me.btn9G.Text = CStr(currentNumberLayout(8, 6))
        Me.btn9H.Text = CStr(currentNumberLayout(8, 7))
        Me.btn9I.Text = CStr(currentNumberLayout(8, 8))

        Dim i As Integer
        i = 0
        'Each group of 9 is an item.
        For i = 0 To 80
            ' The board has nine columns, an odd number, so alternating by index gives a
            ' checkerboard.
            If i Mod 2 = 1 Then
                Me.BoardBox.Controls.Item(i).BackColor = Color.Gray
            Else
                Me.BoardBox.Controls.Item(i).BackColor = Color.LightGray
            End If
        Next i
        i = 0


        For i = 0 To 80
            ' The board buttons are found by their index in BoardBox.Controls, not by name. The
            ' designer adds them row by row from 1A to 9I, so index i is row i \ 9 and column i
            ' Mod 9. This loop, the colouring loop above and button_Click all depend on that
            ' order, so adding or reordering controls in BoardBox shifts every square.
            If Me.BoardBox.Controls.Item(i).Text = "99" Then
                Me.BoardBox.Controls.Item(i).BackColor = Color.Red
            ElseIf Me.BoardBox.Controls.Item(i).Text = "-1" Then
                'Validate.
                Me.BoardBox.Controls.Item(i).BackColor = Color.Green
                Me.BoardBox.Controls.Item(i).ForeColor = Color.Green
            ElseIf Me.BoardBox.Controls.Item(i).Text = "-2" Then
                Me.BoardBox.Controls.Item(i).BackColor = Color.Red
                Me.BoardBox.Controls.Item(i).ForeColor = Color.Red
            ElseIf Me.BoardBox.Controls.Item(i).Text = "0" Then
                Me.BoardBox.Controls.Item(i).BackColor = Color.Black
                Me.BoardBox.Controls.Item(i).ForeColor = Color.Black
            Else
                Me.BoardBox.Controls.Item(i).ForeColor = Color.Black
            End If
        Next i
    End Sub

    Private Sub button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1G.Click, btn1H.Click, btn1I.Click, Btn1F.Click, btn1E.Click, btn1D.Click, btn1C.Click, btn1B.Click, btn1A.Click, btn2I.Click, btn2H.Click, btn2D.Click, btn2C.Click, btn2B.Click, btn2A.Click, btn2G.Click, btn2F.Click, btn2E.Click, btn3I.Click, btn3H.Click, btn3G.Click, btn3E.Click, btn4G.Click, btn4F.Click, btn4E.Click, btn4D.Click, btn4C.Click, btn4B.Click, btn4A.Click, btn4I.Click, btn4H.Click, btn5I.Click, btn5H.Click, btn5G.Click, btn5F.Click, btn5E.Click, btn5D.Click, btn5C.Click, btn5B.Click, btn5A.Click, btn6I.Click, btn6H.Click, btn6G.Click, btn6F.Click, btn6E.Click, btn6D.Click, btn6C.Click, btn6B.Click, btn6A.Click, btn7I.Click, btn7H.Click, btn7G.Click, btn7F.Click, btn7E.Click, btn7D.Click, btn7C.Click, btn7B.Click, btn7A.Click, btn8I.Click, btn8H.Click, btn8G.Click, btn8F.Click, btn8E.Click, btn8D.Click, btn8C.Click, btn8B.Click, btn8A.Click, btn9I.Click, btn9H.Click, btn9G.Click, btn9F.Click, btn9E.Click, btn9D.Click, btn9C.Click, btn9B.Click, btn9A.Click, btn3A.Click, btn3B.Click, btn3C.Click, btn3D.Click, btn3F.Click

        'Take the position of the button clicked and compute the index.
        intendedPosition(0) = Me.BoardBox.Controls.IndexOf(sender) \ 9
        intendedPosition(1) = Me.BoardBox.Controls.IndexOf(sender) Mod 9
        intendedPositionChange = True
        Call playGame()

    End Sub
#Region " Computer AI "
    'This is where the computer makes a move.
    Private Sub computerMove()
        'Choose the best possible move.
        'Verify that the game hasn't ended.
        Call bindGrid()

        'Here's what i'll do.
        'Base case is there must be a puzzle.
        'Go to the first possible peice and compute it's value after 2 moves.
        'Then go to the second possible peice and see if it's value is better than the first one.  Keep going for short term points.
        'Calculate long term advantage through player one/two score.  If ahead, try to compute long term gains.  If behind onlys how short term gains
        'If score is close, focus on short term gains.

        'Generalize it to 2 moves.
        If firstPlayerTurn = True And playerOneHuman = False Then
            'It's the player.
            Call Me.calculateComputerMove(Me.playerOneScore, Me.playerTwoScore)
        ElseIf firstPlayerTurn = False And playerTwoHuman = False Then
            'Computer level 1
            Me.calculateComputerMove(Me.playerTwoScore, Me.playerOneScore)
        End If


    End Sub

    'This is a new function, holding the variables i want.
    Private Sub calculateComputerMove(ByVal firstScore As Integer, ByVal secondScore As Integer)
        Dim firstMove() As Integer = {0, 0}
        Dim secondMove() As Integer = {0, 0}
        Dim thirdMove() As Integer = {0, 0}
        Dim tempmaxlv2(,) As Integer = {{-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}}
        Dim tempmaxlv1(,) As Integer = {{-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}}
        Dim temptotal(,) As Integer = {{-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}, {-10, -10, -10}}
        ' The starting score of -50 is below anything a valid move can score. The first legal
        ' neighbour therefore always replaces it.
        Dim maxFirstMove() As Integer = {0, 0, -50}
        Dim max1, max2, j, k, lvl2j As Integer

        j = 0
        k = 0
        lvl2j = 0

        ' Each j (and each k and lvl2j below) picks one step direction. CInt rounds the cosine and
        ' sine of j * 1.57, so the rough value of pi still gives exact unit steps. The steps are
        ' j=0 (+1,0), j=1 (0,+1), j=2 (-1,0) and j=3 (0,-1).
        For j = 0 To 3
            ' Each first move is scored on its own replies and follow-ups.
            max1 = 0
            max2 = 0
            'Loop through the four possible ways you can get broken up.
            'Note that nothing needs to be split up since you are going to one side directly, or going up by one and then to the side directly.
            '3 cases.  You don't split, you go up once and then split to either side, or you go up, then up, then split left or right. 
            firstMove(0) = CInt((1 * Math.Cos(j / 2 * 3.14)) + Me.currentPosition(0))
            firstMove(1) = CInt((1 * Math.Sin(j / 2 * 3.14)) + Me.currentPosition(1))

            'Make sure that the move is allowed.  
            If Me.validatePosition(Me.currentPosition(0), Me.currentPosition(1), firstMove(0), firstMove(1)) = True Then
                'We are storing the move, not this leaf.  Store the total points here.
                If maxFirstMove(2) < Me.currentNumberLayout(firstMove(0), firstMove(1)) Then
                    maxFirstMove(0) = firstMove(0)
                    maxFirstMove(1) = firstMove(1)
                    maxFirstMove(2) = Me.currentNumberLayout(firstMove(0), firstMove(1))
                End If

                'Note that you could get to the current player position, but never beyond.
                'For every j minimum
                'Calculate the second possible move
                For k = 0 To 3

                    secondMove(0) = CInt((1 * Math.Cos(k / 2 * 3.14)) + firstMove(0))
                    secondMove(1) = CInt((1 * Math.Sin(k / 2 * 3.14)) + firstMove(1))

                    ' A second step back onto the marker is skipped.
                    If Me.validatePosition(firstMove(0), firstMove(1), secondMove(0), secondMove(1)) = True And Not (secondMove(0) = Me.currentPosition(0) And secondMove(1) = Me.currentPosition(1)) Then
                        'Calculate the best move for the second level.  This is the ultimate destination.
                        For lvl2j = 0 To 3

                            thirdMove(0) = CInt((1 * Math.Cos(lvl2j / 2 * 3.14)) + secondMove(0))
                            thirdMove(1) = CInt((1 * Math.Sin(lvl2j / 2 * 3.14)) + secondMove(1))

                            ' Likewise, a third step back onto the first step is skipped.
                            If Me.validatePosition(secondMove(0), secondMove(1), thirdMove(0), thirdMove(1)) = True And Not (firstMove(0) = thirdMove(0) And firstMove(1) = thirdMove(1)) Then

                                'This is the best move.  Now find the point value.
                                'Store value in the match
                                temptotal(lvl2j, 0) = thirdMove(0)
                                temptotal(lvl2j, 1) = thirdMove(1)
                                temptotal(lvl2j, 2) = Me.currentNumberLayout(thirdMove(0), thirdMove(1))
                                'This is the best move.  If it is higher than the temptotle stored position, replace it.
                                If max2 < temptotal(lvl2j, 2) Then
                                    max2 = temptotal(lvl2j, 2)
                                    ' firstScore is always the moving side's own score. Behind
                                    ' means trailing the opponent.
                                    If firstScore < secondScore Then
                                        If Me.currentNumberLayout(thirdMove(0), thirdMove(1)) = 0 Then
                                            'Subtract because it could end there.
                                            'Add a new move instead to discourage this move.  Subtract 5.
                                            max2 = max2 - 5
                                        End If
                                    Else

                                        max2 = max2 + 2
                                    End If
                                End If
                            End If
                        Next lvl2j

                        'Meat is applied 
                        tempmaxlv1(k, 0) = secondMove(0)
                        tempmaxlv1(k, 1) = secondMove(1)
                        tempmaxlv1(k, 2) = Me.currentNumberLayout(secondMove(0), secondMove(1))
                        'Replace item(k, 2) with "tempmax" values only if this is the best temp max.
                        If max1 < tempmaxlv1(k, 2) Then
                            max1 = tempmaxlv1(k, 2)
                            If firstScore < secondScore Then
                                ' When behind, the deficit is added to the best second-step value.
                                ' For example, trailing 10 to 15 with a 6 on that square gives
                                ' max1 = 11.
                                max1 = max1 + (secondScore - firstScore)
                                If Me.currentNumberLayout(secondMove(0), secondMove(1)) = 0 Then
                                    'Add a new move instead to make this move more desirable.  Add 5.
                                    max1 = max1 + 5
                                End If

                            Else

                                'We are way in the lead.  Play for the short term.  Place a negative here.
                                'Awe going straight first when you win is usually pretty good.  Negotiate.
                                max1 = max1 - 2
                            End If
                        End If
                    End If
                Next k

                'Max of third level moves is stored
                tempmaxlv2(j, 0) = firstMove(0)
                tempmaxlv2(j, 1) = firstMove(1)
                ' A first move scores its own square, minus the best square the opponent could
                ' take next, plus the best square reachable after that. For example, 7 - 4 + 6 =
                ' 9.
                tempmaxlv2(j, 2) = Me.currentNumberLayout(firstMove(0), firstMove(1)) - max1 + max2

                If maxFirstMove(2) < tempmaxlv2(j, 2) Then
                    'Replace "maxFirstMove" values only if this is the best temp max.
                    maxFirstMove(0) = tempmaxlv2(j, 0)
                    maxFirstMove(1) = tempmaxlv2(j, 1)
                    maxFirstMove(2) = tempmaxlv2(j, 2)
                End If
            End If
        Next j

        'Go to the outside peice which has the highest possible return.

        'Updating functions:
        Me.intendedPosition(0) = maxFirstMove(0)
        Me.intendedPosition(1) = maxFirstMove(1)

        maxFirstMove(2) = -10
        intendedPositionChange = True

        'Finished with the action.  Lets update it to the screen.
        Me.Refresh()
        Thread.Sleep(500)
        ' playGame calls computerMove again, which comes back here. With no human players, the
        ' whole game runs as one nested chain inside a single click, one level per move.
        Call playGame()
    End Sub
#End Region

    Private Sub btn1player_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1player.Click
        ' The computer plays side two. Nothing moves until the human's first click.
        playerOneHuman = True
        playerTwoHuman = False
        Me.BoardBox.Visible = True
        btn1player.Visible = False
        btn2player.Visible = False
        btn0player.Visible = False
    End Sub

    Private Sub btn2Player_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2player.Click
        playerOneHuman = True
        playerTwoHuman = True
        Me.BoardBox.Visible = True
        btn1player.Visible = False
        btn2player.Visible = False
        btn0player.Visible = False
    End Sub

    Private Sub btn0players_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn0player.Click
        playerOneHuman = False
        playerTwoHuman = False
        Me.BoardBox.Visible = True
        btn1player.Visible = False
        btn2player.Visible = False
        btn0player.Visible = False
        ' With no human to click, this call starts the computer's first move.
        Call Me.playGame()
    End Sub

    Private Sub lstGameText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstGameText.SelectedIndexChanged

        'Fake new game.  Go back to the main screen.
        randomize()
        'Declare the marker's position
        currentPosition(0) = 4
        currentPosition(1) = 4
        'As it's the first, position this thing right in the center.
        currentNumberLayout(currentPosition(0), currentPosition(1)) = -1  'Startup value.

        'Let the user know what's going on, as it's the first play.
        lstGameText.Items.Clear()
        lstGameText.Items.Add("This is a strategy game with a simple premise.  You must")
        lstGameText.Items.Add("collect more points than your opponent.  There is a marker")
        lstGameText.Items.Add("in the middle of the board, colored green.  That is the focus")
        lstGameText.Items.Add("of the game.  The first player may click on a square next to")
        lstGameText.Items.Add("that.  That first player will get the points from the square")
        lstGameText.Items.Add("that was just clicked.  The green marker is moved to the")
        lstGameText.Items.Add("square that was just selected.  From that position, the ")
        lstGameText.Items.Add("Second player may choose a new square to select.  Each")
        lstGameText.Items.Add("player continues until neither player can click on a button")
        lstGameText.Items.Add("adjacent to the green marker.  The person with the most")
        lstGameText.Items.Add("points at that time wins.")
        lstGameText.Items.Add("")
        lstGameText.Items.Add("Made by Sam Reed, www.reedgames.example")
        lstGameText.Items.Add("Last edited: April 2, 2006")
        lstGameText.Items.Add("")
        lstGameText.Items.Add("Player one's turn")

        bindGrid()
        Me.BoardBox.Visible = False

        ' These values only hold until a mode button sets them again.
        playerOneHuman = True
        playerTwoHuman = True
        btn1player.Visible = True
        btn2player.Visible = True
        btn0player.Visible = True


        ' Scores, turn and game-over state are reset here rather than in Form1_Load. Load relies
        ' on the field initialisers instead.
        gameOver = False
        playerOneScore = 0
        playerTwoScore = 0
        firstPlayerTurn = True
    End Sub

End Class
