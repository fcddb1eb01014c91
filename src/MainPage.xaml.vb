' Runs the frog-crossing puzzle: brown frogs start on the left stones and green frogs on the
' right, and the puzzle is solved when the two groups have swapped sides. Frogs holds the logical
' board, and each frog control's Tag holds its stone index. A click checks Frogs, updates both,
' slides the frog with Go and lifts it with Jump on jumps and brown steps. IsOneFrogSelected
' blocks further clicks until a storyboard completes or Tmr ticks. The tick also compares Board
' with the solved layout.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Partial Public Class MainPage
    Inherits UserControl

    Private Frogs As List(Of FrogPos)
    Dim MoveDuration As Duration
    ''' <summary>
    ''' Lays the seven stones on MainCvs in stone order, the lily pad as child 3, and the Reset
    ''' button right of stone 6. Tmr's interval covers the longest move, a hop of twice MoveDuration.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The array gives the list seven entries, all V as the enum's zero value, so indexes 0 to
        ' 6 can be assigned directly; ResetBtn_Click fills in the real layout.
        Frogs = New List(Of FrogPos)(New FrogPos(6) {})
        MoveDuration = New Duration(TimeSpan.FromMilliseconds(300))
        Go = New Storyboard
        Jump = New Storyboard
        [Tmr] = New System.Windows.Threading.DispatcherTimer
        [Tmr].Interval = TimeSpan.FromMilliseconds(600)
        Dim i As Integer
        For i = 0 To 6
            ' Child index must equal stone index at start: ResetBtn_Click places child k on stone
            ' k, and the moves use MainCvs.Children(3) as the lily pad.
            If i = 3 Then
                MainCvs.Children.Add(New nenu)
            Else
                Dim Frog As New Anim
                Frog.FrameNumber = 4
                Frog.RubanUriString = If(i < 3, "../img/browngo.png", "../img/greengo.png")
                AddHandler Frog.AnimMouseLeftButtonDown, AddressOf Frog_MouseLeftButtonDown
                MainCvs.Children.Add(Frog)
            End If
        Next i
        ResetBtn = New Button
        System.Windows.Controls.Canvas.SetLeft(ResetBtn, 96 * 7)
        BckCvs.Children.Add(ResetBtn)
        ' Calling the click handler directly sets every child's position and Tag, the Frogs layout
        ' and the button caption, none of which the loop above sets.
        ResetBtn_Click(ResetBtn, New RoutedEventArgs)
    End Sub
    ''' <summary>
    ''' Rebuilds Board from the stones in order (BBBVGGG at start) and starts Tmr, so the solved check
    ''' runs on the next tick.
    ''' </summary>
    Private Sub UpdateScreen()
        Dim CurrFrogPos As FrogPos
        Board = ""
        For Each CurrFrogPos In Frogs
            Board = Board + CurrFrogPos.ToString
        Next CurrFrogPos
        [Tmr].Start()
    End Sub
    Private WithEvents Go As Storyboard
    Private WithEvents Jump As Storyboard
    ''' <summary>
    ''' Set from a frog click until a storyboard completes or Tmr ticks; while it is set, clicks are
    ''' ignored, so Ctl keeps pointing at the moving frog.
    ''' </summary>
    Private IsOneFrogSelected As Boolean
    Private Sub Frog_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If IsOneFrogSelected = False Then
            IsOneFrogSelected = True
            ' sender is the Image inside Anim, which Anim passes on unchanged; Image,
            ' ScrollViewer, Anim is the tree Anim builds itself.
            Dim myImage As Image = CType(sender, Image)
            Dim Svr As ScrollViewer = CType(myImage.Parent, ScrollViewer)
            Ctl = CType(Svr.Parent, Anim)
            Dim i As Integer = CInt(Ctl.Tag)
            Select Case Frogs(i)
                ' Tags track only frogs, so this case moves nothing; like a frog with no legal
                ' move, the click still plays the sound, and the next Tmr tick releases the lock.
                Case FrogPos.V

                Case FrogPos.G
                    ' Green frogs move only left, one stone into the empty one or two over another
                    ' frog. At start, the green frog on stone 4 finds Frogs(3) = V, so the board
                    ' becomes BBBGVGG, its Tag becomes 3 and Canvas.Left slides from 384 to 288.
                    If i - 1 >= 0 AndAlso Frogs(i - 1) = FrogPos.V Then
                        Frogs(i) = FrogPos.V
                        Frogs(i - 1) = FrogPos.G
                        Ctl.RubanUriString = "../img/greengo.png"
                        Ctl.Animated = True
                        Ctl.Tag = i - 1
                        Dim Dam As New DoubleAnimation
                        Dam.Duration = MoveDuration
                        With Dam
                            .To = 96 * (i - 1)
                            With Go
                                ' Go relies on Go_Completed to clear its children, so each Begin
                                ' runs only this move's animation.
                                .Children.Add(Dam)
                                System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Left)"))
                                .Begin()
                            End With
                        End With
                        ' The lily pad is placed at once on the stone the frog just left, while
                        ' the frog is still sliding.
                        System.Windows.Controls.Canvas.SetLeft(MainCvs.Children(3), 96 * i)
                    ElseIf i - 2 >= 0 AndAlso Frogs(i - 2) = FrogPos.V Then
                        Frogs(i) = FrogPos.V
                        Frogs(i - 2) = FrogPos.G
                        Ctl.RubanUriString = "../img/greenjump.png"
                        Ctl.Animated = True
                        Ctl.Tag = i - 2
                        Dim Dam As New DoubleAnimation
                        Dam.Duration = MoveDuration
                        With Dam
                            .To = 96 * (i - 2)
                            With Go
                                .Children.Add(Dam)
                                System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Left)"))
                                .Begin()
                            End With
                        End With
                        Dam = New System.Windows.Media.Animation.DoubleAnimation()
                        Dam.Duration = MoveDuration
                        With Dam
                            .From = 0
                            ' AutoReverse makes a hop 48 up and back down on Canvas.Top, lasting
                            ' twice MoveDuration.
                            .To = -48
                            .AutoReverse = True
                            With Jump
                                ' Jump keeps its children after completing, so the previous
                                ' animation is removed here before the new one is added.
                                .Children.Clear()
                                .Children.Add(Dam)
                                System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Top)"))
                                .Begin()
                            End With
                        End With
                        System.Windows.Controls.Canvas.SetLeft(MainCvs.Children(3), 96 * i)
                    End If
                Case FrogPos.B
                    ' Brown frogs mirror the green rules toward higher indexes, bounded by the
                    ' seven stones. A brown step also bobs 20 up and back on Canvas.Top, lasting
                    ' twice MoveDuration, which green steps do not.
                    If i + 1 < 7 AndAlso Frogs(i + 1) = FrogPos.V Then
                        Frogs(i) = FrogPos.V
                        Frogs(i + 1) = FrogPos.B
                        Ctl.RubanUriString = "../img/browngo.png"
                        Ctl.Animated = True
                        Ctl.Tag = i + 1
                        Dim Dam As New DoubleAnimation
                        Dam.Duration = MoveDuration
                        With Dam
                            .To = 96 * (i + 1)
                            With Go
                                .Children.Add(Dam)
                                System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Left)"))
                                .Begin()
                            End With
                        End With
                        Dam = New System.Windows.Media.Animation.DoubleAnimation()
                        Dam.Duration = MoveDuration
                        With Dam
                            .From = 0
                            .To = -20
                            .AutoReverse = True
                            With Jump
                                .Children.Clear()
                                .Children.Add(Dam)
                                System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Top)"))
                                .Begin()
                            End With
                        End With
                        System.Windows.Controls.Canvas.SetLeft(MainCvs.Children(3), 96 * i)
                    ElseIf i + 2 < 7 AndAlso Frogs(i + 2) = FrogPos.V Then
                        If i + 1 <= 5 Then
                            Frogs(i) = FrogPos.V
                            Frogs(i + 2) = FrogPos.B
                            Ctl.RubanUriString = "../img/brownjump.png"
                            Ctl.Animated = True
                            Ctl.Tag = i + 2
                            Dim Dam As New DoubleAnimation
                            Dam.Duration = MoveDuration
                            With Dam
                                .To = 96 * (i + 2)
                                With Go
                                    .Children.Add(Dam)
                                    System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                    System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Left)"))
                                    .Begin()
                                End With
                            End With
                            Dam = New System.Windows.Media.Animation.DoubleAnimation()
                            Dam.Duration = MoveDuration
                            With Dam
                                .From = 0
                                .To = -48
                                .AutoReverse = True
                                With Jump
                                    .Children.Clear()
                                    .Children.Add(Dam)
                                    System.Windows.Media.Animation.Storyboard.SetTarget(Dam, Ctl)
                                    System.Windows.Media.Animation.Storyboard.SetTargetProperty(Dam, New PropertyPath("(Canvas.Top)"))
                                    .Begin()
                                End With
                            End With
                            System.Windows.Controls.Canvas.SetLeft(MainCvs.Children(3), 96 * i)
                        End If
                    End If
            End Select
            ' Stopping first makes FrgMel start over on each click, even while the previous sound
            ' is still playing.
            [FrgMel].Stop()
            [FrgMel].Play()
            ' Runs for every click that gets past the lock, whether or not a frog moved.
            UpdateScreen()
        End If
    End Sub
    Dim Ctl As Anim
    Private Sub Go_Completed(ByVal sender As Object, ByVal e As EventArgs) Handles Go.Completed
        With Go
            ' Stopping the storyboard drops the animated value, so Canvas.Left is then set from
            ' the new Tag to keep the frog on its stone.
            .Stop()
            .Children.Clear()
        End With
        System.Windows.Controls.Canvas.SetLeft(Ctl, 96 * CInt(Ctl.Tag))
        IsOneFrogSelected = False
    End Sub
    Private Sub Jump_Completed(ByVal sender As Object, ByVal e As EventArgs) Handles Jump.Completed
        ' Stopping returns Canvas.Top to its base value, and with AutoReverse the hop has already
        ' ended back at 0.
        Jump.Stop()
        IsOneFrogSelected = False
    End Sub
    Private WithEvents Tmr As System.Windows.Threading.DispatcherTimer
    Private WithEvents ResetBtn As Button
    Private Board As String
    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles [Tmr].Tick
        ' Single-shot: UpdateScreen restarts it after each click, so the check runs once, 600 ms
        ' later, and also releases the lock.
        [Tmr].Stop()
        IsOneFrogSelected = False
        ' Greens on stones 0 to 2 and browns on 4 to 6 is the solved layout; EndTbk stays shown
        ' until reset.
        If Board = "GGGVBBB" Then
            [EndTbk].Visibility = Windows.Visibility.Visible
        End If
    End Sub
    Private Sub ResetBtn_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ResetBtn.Click
        Dim i As Integer = 0
        Dim CurrFrog As UserControl
        ' Frogs and the lily pad are all UserControls. Child k goes back to left 96 * k with Tag
        ' k, which restores the start layout because the children's order never changes.
        For Each CurrFrog In MainCvs.Children
            System.Windows.Controls.Canvas.SetLeft(CurrFrog, i * 96)
            CurrFrog.Tag = i
            i += 1
        Next CurrFrog
        ' Frogs must match the children placed above: browns on 0 to 2, the empty stone 3, greens
        ' on 4 to 6.
        Frogs(0) = FrogPos.B
        Frogs(1) = FrogPos.B
        Frogs(2) = FrogPos.B
        Frogs(3) = FrogPos.V
        Frogs(4) = FrogPos.G
        Frogs(5) = FrogPos.G
        Frogs(6) = FrogPos.G
        ResetBtn.Content = "Reset"
        [EndTbk].Visibility = Windows.Visibility.Collapsed
        IsOneFrogSelected = False
    End Sub
End Class
''' <summary>
''' V marks the empty stone, and G and B are the two frog kinds. The member names make up Board.
''' </summary>
Public Enum FrogPos
    V
    G
    B
End Enum
