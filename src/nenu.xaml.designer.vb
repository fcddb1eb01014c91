Partial Public Class nenu
    Inherits System.Windows.Controls.UserControl

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded = True Then
            Return
        End If
        _contentLoaded = True

        'Load the XAML Resources
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/Furufroog;component/nenu.xaml", Global.System.UriKind.Relative))
    End Sub
End Class
