' Plays a horizontal sprite strip as a short frame animation. The strip image sits in a
' Size-by-Size ScrollViewer with hidden scroll bars, so only one frame shows at a time. While
' Animated is True, each timer tick scrolls one frame width further, and the run stops by itself
' back on frame 0 after FrameNumber ticks. Clicks on the image are passed on through
' AnimMouseLeftButtonDown.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Partial Public Class Anim
    Inherits UserControl

    Private Svr As ScrollViewer
    Sub New()
        ' _Size and _Interval already hold 96 and 50 here, because field initializers run before
        ' the rest of the constructor body.
        Svr = New ScrollViewer
        With Svr
            .Height = _Size
            .Width = _Size
            .BorderThickness = New Thickness(0)
            .Padding = New Thickness(0)
            .HorizontalScrollBarVisibility = Controls.ScrollBarVisibility.Hidden
            .VerticalScrollBarVisibility = Controls.ScrollBarVisibility.Hidden
        End With
        Tmr = New Windows.Threading.DispatcherTimer
        Tmr.Interval = TimeSpan.FromMilliseconds(_Interval)
        Img = New Image
        InitializeComponent()
        Svr.Content = Img
        Me.Content = Svr
    End Sub

    Private WithEvents Tmr As System.Windows.Threading.DispatcherTimer
    ''' <summary>
    ''' Zero-based frame on show; frame k sits at horizontal offset k * Size in the strip.
    ''' </summary>
    Private FrameIndex As Integer
    Private WithEvents Img As Image

    Public Property RubanUriString() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            Img.Source = New BitmapImage(New Uri(value, UriKind.Relative))
        End Set
    End Property
    Private _FrameNumber As Integer
    Public Property FrameNumber() As Integer
        Get
            Return _FrameNumber
        End Get
        Set(ByVal value As Integer)
            _FrameNumber = value
        End Set
    End Property
    Private _Size As Double = 96
    Public Property Size() As Double
        Get
            Return _Size
        End Get
        Set(ByVal value As Double)
            _Size = value
            With Svr
                .Height = _Size
                .Width = _Size
            End With
        End Set
    End Property
    Private _Animated As Boolean
    Public Property Animated() As Boolean
        Get
            Return _Animated
        End Get
        Set(ByVal value As Boolean)
            _Animated = value
            Select Case _Animated
                Case False
                    [Tmr].Stop()
                    Svr.ScrollToHorizontalOffset(0)
                Case True
                    ' Animated keeps reading True after the timer stops itself at the end of the
                    ' strip, and setting it True again restarts from frame 0.
                    FrameIndex = 0
                    [Tmr].Start()
            End Select
        End Set
    End Property
    Private _Interval As Integer = 50
    Public Property Interval() As Integer
        Get
            Return _Interval
        End Get
        Set(ByVal value As Integer)
            _Interval = value
            [Tmr].Interval = TimeSpan.FromMilliseconds(_Interval)
        End Set
    End Property
    Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles [Tmr].Tick
        FrameIndex += 1
        ' With FrameNumber 4 and Size 96, the ticks show offsets 96, 192 and 288, and the fourth
        ' tick resets to 0 and stops, so one run takes four intervals (200 ms at the default 50).
        If FrameIndex = _FrameNumber Then
            FrameIndex = 0
            [Tmr].Stop()
        End If
        Svr.ScrollToHorizontalOffset(FrameIndex * _Size)
    End Sub
    Public Event AnimMouseLeftButtonDown(ByVal sender As Object, ByVal e As Windows.Input.MouseButtonEventArgs)
    Private Sub Img_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Img.MouseLeftButtonDown
        ' sender stays the inner Image, not this control; MainPage walks from it through Parent to
        ' reach the Anim.
        RaiseEvent AnimMouseLeftButtonDown(sender, e)
    End Sub
End Class
