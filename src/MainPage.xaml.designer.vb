Partial Public Class MainPage
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    Friend WithEvents BckCvs As Global.System.Windows.Controls.Canvas

    Friend WithEvents EndTbk As Global.System.Windows.Controls.TextBlock

    Friend WithEvents MainCvs As Global.System.Windows.Controls.Canvas

    Friend WithEvents FrgMel As Global.System.Windows.Controls.MediaElement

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
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/Furufroog;component/MainPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.BckCvs = CType(Me.FindName("BckCvs"), Global.System.Windows.Controls.Canvas)
        Me.EndTbk = CType(Me.FindName("EndTbk"), Global.System.Windows.Controls.TextBlock)
        Me.MainCvs = CType(Me.FindName("MainCvs"), Global.System.Windows.Controls.Canvas)
        Me.FrgMel = CType(Me.FindName("FrgMel"), Global.System.Windows.Controls.MediaElement)
    End Sub
End Class
