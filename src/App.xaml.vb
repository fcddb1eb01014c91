' Starts the Silverlight application with MainPage as its root visual. When no debugger is
' attached, it turns unhandled exceptions into a JavaScript error thrown in the hosting page, and
' the application keeps running.
Imports System.Windows
Partial Public Class App
    Inherits Application

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Application_Startup(ByVal o As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        ' Load the main control here
        Me.RootVisual = New MainPage()
    End Sub

    Private Sub Application_Exit(ByVal o As Object, ByVal e As EventArgs) Handles Me.[Exit]
        ' This code is executed when the application closes.
    End Sub

    Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs) Handles Me.UnhandledException
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' Keep the application running and report the error to the hosting page
            e.Handled = True
            ' Reporting is queued on the dispatcher, so it runs after this handler returns.
            Deployment.Current.Dispatcher.BeginInvoke(New Action(Of ApplicationUnhandledExceptionEventArgs)(AddressOf ReportErrorToDOM), e)
        End If
    End Sub

    Private Sub ReportErrorToDOM(ByVal e As ApplicationUnhandledExceptionEventArgs)
        Try
            Dim errMsg As String = e.ExceptionObject.Message & e.ExceptionObject.StackTrace
            ' Double quotes become single quotes and CRLF becomes \n, so the text fits inside the
            ' double-quoted JavaScript string built below.
            errMsg = errMsg.Replace(""""c, "'"c).Replace(vbCrLf, "\n")

            System.Windows.Browser.HtmlPage.Window.Eval("throw new Error(""Unhandled Error in Silverlight Application " & errMsg & """);")
        Catch
        End Try
    End Sub

End Class
