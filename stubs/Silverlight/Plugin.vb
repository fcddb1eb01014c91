' Stands in for Silverlight's browser plug-in: it starts the application, hands it clicks, lets
' time pass on the dispatcher's virtual clock and draws the screen as text.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading

Public Module Plugin
    ''' <summary>
    ''' Where the hosting page's script goes.
    ''' </summary>
    Public Property Output As IO.TextWriter = Console.Out

    ''' <summary>
    ''' Begins a fresh session on app: an empty queue, the clock at zero, then Startup.
    ''' </summary>
    Public Sub Start(ByVal app As Application)
        Dispatcher.Clear()
        Run(AddressOf app.RaiseStartup)
        Wait(0)
    End Sub

    Public Sub Wait(ByVal ms As Double)
        Dispatcher.RunUntil(Dispatcher.Now + ms)
    End Sub

    Public Sub Quit()
        Run(AddressOf Application.Current.RaiseExit)
    End Sub

    ''' <summary>
    ''' A left press on the innermost element under element's Content: a Button is clicked, and
    ''' anything else gets MouseLeftButtonDown, which then bubbles up through its ancestors.
    ''' </summary>
    Public Sub Click(ByVal element As UIElement)
        Do While TypeOf element Is ContentControl AndAlso TypeOf CType(element, ContentControl).Content Is UIElement
            element = CType(element, ContentControl).Content
        Loop
        Dim Pressed As UIElement = element
        Run(Sub()
                If TypeOf Pressed Is Button Then
                    CType(Pressed, Button).RaiseClick()
                    Return
                End If
                Dim e As New Input.MouseButtonEventArgs
                Dim Current As UIElement = Pressed
                Do While Current IsNot Nothing
                    Current.RaiseMouseLeftButtonDown(e)
                    Current = TryCast(CType(Current, FrameworkElement).Parent, UIElement)
                Loop
            End Sub)
        Wait(0)
    End Sub

    ''' <summary>
    ''' Runs work so that an exception it throws goes to the application's UnhandledException, and
    ''' on only where no handler set Handled.
    ''' </summary>
    Friend Sub Run(ByVal work As Action)
        Try
            work()
        Catch ex As Exception
            Dim Args As New ApplicationUnhandledExceptionEventArgs(If(TypeOf ex Is Reflection.TargetInvocationException, ex.InnerException, ex), False)
            If Application.Current IsNot Nothing Then Application.Current.RaiseUnhandledException(Args)
            If Not Args.Handled Then Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the screen, one numbered line per visible element from the root visual down, and
    ''' gives back the drawn elements in line order.
    ''' </summary>
    Public Function Draw(ByVal writer As IO.TextWriter) As List(Of UIElement)
        Dim Drawn As New List(Of UIElement)
        DrawElement(Application.Current.RootVisual, 0, writer, Drawn)
        Return Drawn
    End Function

    Private Sub DrawElement(ByVal element As Object, ByVal depth As Integer, ByVal writer As IO.TextWriter, ByVal drawn As List(Of UIElement))
        If Not TypeOf element Is FrameworkElement OrElse element.Visibility = Visibility.Collapsed Then Return
        Dim Line As String = $"{drawn.Count,3} {New String(" "c, 2 * depth)}{element.GetType.Name}"
        If element.Name <> "" Then Line &= " " & element.Name
        For Each Attached As KeyValuePair(Of String, Double) In CType(element, DependencyObject).Attached
            Line &= $" {Attached.Key}={Attached.Value}"
        Next
        Select Case True
            Case TypeOf element Is TextBlock
                Line &= $" ""{element.Text}"""
            Case TypeOf element Is Button
                Line &= $" [{element.Content}]"
            Case TypeOf element Is Image
                Line &= " " & CType(element.Source, Media.Imaging.BitmapImage).UriSource.OriginalString
            Case TypeOf element Is ScrollViewer
                Line &= $" offset={element.HorizontalOffset}"
            Case TypeOf element Is MediaElement
                Line &= " " & element.Source.OriginalString & If(CType(element, MediaElement).Playing, " playing", "")
        End Select
        writer.WriteLine(Line)
        drawn.Add(element)
        If TypeOf element Is ContentControl Then DrawElement(element.Content, depth + 1, writer, drawn)
        If TypeOf element Is Panel Then
            For Each Child As UIElement In element.Children
                DrawElement(Child, depth + 1, writer, drawn)
            Next
        End If
    End Sub
End Module
