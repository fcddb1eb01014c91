' Stands in for Silverlight's runtime: the dispatcher on a virtual clock, its timer and the storyboards.
Namespace System.Windows
    Public Structure Duration
        Public ReadOnly Property TimeSpan As TimeSpan
        Public Sub New(ByVal timeSpan As TimeSpan)
            _TimeSpan = timeSpan
        End Sub
    End Structure

    Public Class PropertyPath
        Public ReadOnly Property Path As String
        Public Sub New(ByVal path As String)
            _Path = path
        End Sub
    End Class
End Namespace

Namespace System.Windows.Threading
    ''' <summary>
    ''' The one queue of calls, each due at a time in milliseconds on a virtual clock that only
    ''' Plugin moves on.
    ''' </summary>
    Public Class Dispatcher
        Friend Shared Now As Double
        Private Shared ReadOnly Queue As New List(Of Tuple(Of Double, Action))
        Public Sub BeginInvoke(ByVal d As [Delegate], ByVal ParamArray args As Object())
            Schedule(0, Sub() d.DynamicInvoke(args))
        End Sub
        Friend Shared Sub Schedule(ByVal Delay As Double, ByVal Work As Action)
            Queue.Add(Tuple.Create(Now + Delay, Work))
        End Sub
        Friend Shared Sub Clear()
            Queue.Clear()
            Now = 0
        End Sub
        ''' <summary>
        ''' Runs every call due by Time in time order, those queued for one time in queue order.
        ''' </summary>
        Friend Shared Sub RunUntil(ByVal Time As Double)
            Do
                Dim Due As Tuple(Of Double, Action) = Queue.Where(Function(Q) Q.Item1 <= Time).OrderBy(Function(Q) Q.Item1).FirstOrDefault
                If Due Is Nothing Then Exit Do
                Queue.Remove(Due)
                Now = Due.Item1
                Plugin.Run(Due.Item2)
            Loop
            Now = Time
        End Sub
    End Class

    Public Class DispatcherTimer
        Public Property Interval As TimeSpan
        Public Event Tick(ByVal sender As Object, ByVal e As EventArgs)
        ''' <summary>
        ''' Start and Stop each begin a new run, so a tick queued by an earlier run is dropped.
        ''' </summary>
        Private Run As Integer
        Public Sub Start()
            [Stop]()
            Dim ThisRun As Integer = Run
            Dim TickAt As Action = Nothing
            TickAt = Sub()
                         If Run <> ThisRun Then Return
                         Dispatcher.Schedule(Interval.TotalMilliseconds, TickAt)
                         RaiseEvent Tick(Me, EventArgs.Empty)
                     End Sub
            Dispatcher.Schedule(Interval.TotalMilliseconds, TickAt)
        End Sub
        Public Sub [Stop]()
            Run += 1
        End Sub
    End Class
End Namespace

Namespace System.Windows.Media.Animation
    Public Class Timeline
        Inherits DependencyObject
        Public Property Duration As Duration
        Public Property AutoReverse As Boolean
        Friend Target As DependencyObject
        Friend TargetProperty As PropertyPath
    End Class

    Public Class DoubleAnimation
        Inherits Timeline
        Public Property From As Double?
        Public Property [To] As Double?
    End Class

    ''' <summary>
    ''' Nothing is drawn between Begin and the end: the end value is set at completion.
    ''' </summary>
    Public Class Storyboard
        Inherits Timeline
        Public ReadOnly Property Children As New List(Of Timeline)
        Public Event Completed(ByVal sender As Object, ByVal e As EventArgs)
        Private Run As Integer
        Public Shared Sub SetTarget(ByVal element As Timeline, ByVal target As DependencyObject)
            element.Target = target
        End Sub
        Public Shared Sub SetTargetProperty(ByVal element As Timeline, ByVal path As PropertyPath)
            element.TargetProperty = path
        End Sub
        Public Sub Begin()
            [Stop]()
            Dim ThisRun As Integer = Run
            Dim Length As Double = 0
            Dim Ends As New List(Of Action)
            For Each Dam As DoubleAnimation In Children
                Dim Target As DependencyObject = Dam.Target
                Dim Name As String = Dam.TargetProperty.Path.Trim("("c, ")"c)
                Dim EndValue As Double = If(Dam.AutoReverse, If(Dam.From, Target.GetAttached(Name)), Dam.To.Value)
                Ends.Add(Sub() Target.Attached(Name) = EndValue)
                Length = Math.Max(Length, Dam.Duration.TimeSpan.TotalMilliseconds * If(Dam.AutoReverse, 2, 1))
            Next
            Threading.Dispatcher.Schedule(Length, Sub()
                                                      If Run <> ThisRun Then Return
                                                      Ends.ForEach(Sub(SetEnd) SetEnd())
                                                      RaiseEvent Completed(Me, EventArgs.Empty)
                                                  End Sub)
        End Sub
        Public Sub [Stop]()
            Run += 1
        End Sub
    End Class
End Namespace
