' Stands in for Silverlight's runtime: the elements, with their values and tree, and nothing drawn.
Namespace System.Windows
    Public Class DependencyObject
        ''' <summary>
        ''' Attached values by name, such as "Canvas.Left".
        ''' </summary>
        Friend ReadOnly Attached As New Dictionary(Of String, Double)
        Friend Function GetAttached(ByVal Name As String) As Double
            Dim Value As Double
            Attached.TryGetValue(Name, Value)
            Return Value
        End Function
    End Class

    Public Class UIElement
        Inherits DependencyObject
        Public Property Visibility As Visibility
        Public Event MouseLeftButtonDown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        Friend Sub RaiseMouseLeftButtonDown(ByVal e As Input.MouseButtonEventArgs)
            RaiseEvent MouseLeftButtonDown(Me, e)
        End Sub
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Public Property Width As Double
        Public Property Height As Double
        Public Property Tag As Object
        Public Property Name As String
        ''' <summary>
        ''' Parent is read-only in Silverlight and set by the element tree; here any code may set
        ''' it, and ContentControl.Content and UIElementCollection do.
        ''' </summary>
        Public Property Parent As DependencyObject
        ''' <summary>
        ''' The x:Name elements that Application.LoadComponent found in this component's XAML.
        ''' </summary>
        Friend ReadOnly Names As New Dictionary(Of String, Object)
        ''' <summary>
        ''' Silverlight searches the element's namescope; this stub finds only the names that
        ''' LoadComponent recorded on this same component, so called on any other element it gives
        ''' Nothing.
        ''' </summary>
        Public Function FindName(ByVal Name As String) As Object
            Dim Found As Object = Nothing
            Names.TryGetValue(Name, Found)
            Return Found
        End Function
    End Class

    Public Structure Thickness
        Private Uniform As Double
        Public Sub New(ByVal uniformLength As Double)
            Uniform = uniformLength
        End Sub
    End Structure

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class
End Namespace

Namespace System.Windows.Input
    Public Class MouseButtonEventArgs
        Inherits RoutedEventArgs
    End Class
End Namespace

Namespace System.Windows.Controls
    Public Class Control
        Inherits FrameworkElement
        Public Property BorderThickness As Thickness
        Public Property Padding As Thickness
    End Class

    Public Class ContentControl
        Inherits Control
        Private _Content As Object
        Public Property Content() As Object
            Get
                Return _Content
            End Get
            Set(ByVal value As Object)
                _Content = value
                If TypeOf value Is FrameworkElement Then CType(value, FrameworkElement).Parent = Me
            End Set
        End Property
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Friend Sub RaiseClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Enum ScrollBarVisibility
        Disabled
        Auto
        Hidden
        Visible
    End Enum

    Public Class ScrollViewer
        Inherits ContentControl
        Public Property HorizontalScrollBarVisibility As ScrollBarVisibility
        Public Property VerticalScrollBarVisibility As ScrollBarVisibility
        Public ReadOnly Property HorizontalOffset As Double
        Public Sub ScrollToHorizontalOffset(ByVal offset As Double)
            ' Stores any offset at once, with no clamping to the scrollable width and no wait for
            ' layout as in Silverlight.
            _HorizontalOffset = offset
        End Sub
    End Class

    Public Class Image
        Inherits FrameworkElement
        Public Property Source As Media.ImageSource
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String
    End Class

    Public Class MediaElement
        Inherits FrameworkElement
        Public Property Source As Uri
        Public Property AutoPlay As Boolean
        ''' <summary>
        ''' There is no real sound, so a played croak plays on until Stop.
        ''' </summary>
        Friend Playing As Boolean
        Public Sub Play()
            Playing = True
        End Sub
        Public Sub [Stop]()
            Playing = False
        End Sub
    End Class

    ''' <summary>
    ''' A panel's children, each taking the panel as its Parent when added.
    ''' </summary>
    Public Class UIElementCollection
        Inherits ObjectModel.Collection(Of UIElement)
        Private ReadOnly Owner As Panel
        Friend Sub New(ByVal Owner As Panel)
            Me.Owner = Owner
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UIElement)
            MyBase.InsertItem(index, item)
            ' Silverlight throws when an added element already has a parent; this stub sets Parent
            ' without that check.
            CType(item, FrameworkElement).Parent = Owner
        End Sub
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As UIElementCollection
        Public Sub New()
            _Children = New UIElementCollection(Me)
        End Sub
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class Canvas
        Inherits Panel
        Public Shared Sub SetLeft(ByVal element As UIElement, ByVal length As Double)
            element.Attached("Canvas.Left") = length
        End Sub
        Public Shared Function GetLeft(ByVal element As UIElement) As Double
            Return element.GetAttached("Canvas.Left")
        End Function
        Public Shared Function GetTop(ByVal element As UIElement) As Double
            Return element.GetAttached("Canvas.Top")
        End Function
    End Class
End Namespace

Namespace System.Windows.Media
    Public Class ImageSource
    End Class
End Namespace

Namespace System.Windows.Media.Imaging
    Public Class BitmapImage
        Inherits ImageSource
        Public ReadOnly Property UriSource As Uri
        Public Sub New(ByVal uriSource As Uri)
            _UriSource = uriSource
        End Sub
    End Class
End Namespace
