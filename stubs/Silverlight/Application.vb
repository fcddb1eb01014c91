' Stands in for Silverlight's runtime: the application, its XAML loader and the hosting page.
Imports System.Globalization
Imports System.Windows.Controls

Namespace System.Windows
    Public Class Application
        Public Shared Property Current As Application
        Public Property RootVisual As UIElement
        Public Event Startup(ByVal sender As Object, ByVal e As StartupEventArgs)
        Public Event [Exit](ByVal sender As Object, ByVal e As EventArgs)
        Public Event UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs)

        Public Sub New()
            Current = Me
        End Sub
        Friend Sub RaiseStartup()
            RaiseEvent Startup(Me, New StartupEventArgs)
        End Sub
        Friend Sub RaiseExit()
            RaiseEvent [Exit](Me, EventArgs.Empty)
        End Sub
        Friend Sub RaiseUnhandledException(ByVal e As ApplicationUnhandledExceptionEventArgs)
            RaiseEvent UnhandledException(Me, e)
        End Sub

        Private Const XamlNamespace As String = "http://schemas.microsoft.com/winfx/2006/xaml"
        ''' <summary>
        ''' Reads "/Assembly;component/path" from that assembly's embedded resources onto component.
        ''' </summary>
        Public Shared Sub LoadComponent(ByVal component As Object, ByVal resourceLocator As Uri)
            Dim Parts As String() = resourceLocator.OriginalString.TrimStart("/"c).Split(New String() {";component/"}, StringSplitOptions.None)
            Using Stream As IO.Stream = Reflection.Assembly.Load(Parts(0)).GetManifestResourceStream(Parts(1))
                Fill(component, XElement.Load(Stream), TryCast(component, FrameworkElement))
            End Using
        End Sub
        ''' <summary>
        ''' Sets Target's properties from the attributes of Xml and adds the elements under it.
        ''' </summary>
        Private Shared Sub Fill(ByVal Target As Object, ByVal Xml As XElement, ByVal Component As FrameworkElement)
            For Each Attribute As XAttribute In Xml.Attributes
                Dim Name As String = Attribute.Name.LocalName
                If Attribute.IsNamespaceDeclaration Then
                ElseIf Attribute.Name.NamespaceName = XamlNamespace Then
                    If Name = "Name" Then
                        CType(Target, FrameworkElement).Name = Attribute.Value
                        Component.Names(Attribute.Value) = Target
                    End If
                ElseIf Name.Contains("."c) Then
                    CType(Target, DependencyObject).Attached(Name) = Double.Parse(Attribute.Value, CultureInfo.InvariantCulture)
                Else
                    Dim Prop As Reflection.PropertyInfo = Target.GetType.GetProperty(Name)
                    Prop.SetValue(Target, FromText(Attribute.Value, Prop.PropertyType))
                End If
            Next
            For Each Child As XElement In Xml.Elements
                ' Unlike Silverlight, which resolves each element through its XML namespace, this
                ' stub takes the first type in its own assembly with the element's local name,
                ' reads attached values only as Double, and places children only into a Panel or
                ' into a ContentControl's Content.
                Dim Element As Object = Activator.CreateInstance(GetType(Application).Assembly.GetTypes.First(Function(T) T.Name = Child.Name.LocalName))
                Fill(Element, Child, Component)
                If TypeOf Target Is Panel Then
                    CType(Target, Panel).Children.Add(Element)
                Else
                    CType(Target, ContentControl).Content = Element
                End If
            Next
        End Sub
        Private Shared Function FromText(ByVal Text As String, ByVal Type As Type) As Object
            If Type.IsEnum Then Return [Enum].Parse(Type, Text)
            If Type Is GetType(Uri) Then Return New Uri(Text, UriKind.Relative)
            If Type Is GetType(Media.ImageSource) Then Return New Media.Imaging.BitmapImage(New Uri(Text, UriKind.Relative))
            Return Convert.ChangeType(Text, Type, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public ReadOnly Property ExceptionObject As Exception
        Public Property Handled As Boolean
        Public Sub New(ByVal ex As Exception, ByVal handled As Boolean)
            _ExceptionObject = ex
            Me.Handled = handled
        End Sub
    End Class
End Namespace

Namespace System.Windows.Browser
    Public Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow
    End Class

    Public Class HtmlWindow
        ''' <summary>
        ''' The hosting page's script is the plug-in's output.
        ''' </summary>
        Public Function Eval(ByVal code As String) As Object
            ' Silverlight's Eval runs the script in the hosting page and returns its result; this
            ' stub only writes the script to Plugin.Output and always returns Nothing.
            Plugin.Output.WriteLine(code)
            Return Nothing
        End Function
    End Class
End Namespace
