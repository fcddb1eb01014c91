Imports System.Windows.Controls
Partial Public Class nenu
    Inherits UserControl

    ''' <summary>
    ''' Loads its layout from nenu.xaml and adds no code of its own.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
