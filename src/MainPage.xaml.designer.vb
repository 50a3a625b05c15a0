<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainPage
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    Friend WithEvents btnPrint As System.Windows.Controls.Button
    Friend WithEvents btnPrintAll As System.Windows.Controls.Button
    Friend WithEvents btnPrev As System.Windows.Controls.Button
    Friend WithEvents cboPages As System.Windows.Controls.ComboBox
    Friend WithEvents btnNext As System.Windows.Controls.Button
    Friend WithEvents txtZoom As System.Windows.Controls.TextBlock
    Friend WithEvents sldZoom As System.Windows.Controls.Slider
    Friend WithEvents btnZoom As System.Windows.Controls.Button
    Friend WithEvents scrollViewer1 As System.Windows.Controls.ScrollViewer
    Friend WithEvents backgroundCanvas As System.Windows.Controls.Canvas

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True

        'Load the XAML file.
        System.Windows.Application.LoadComponent(Me, New System.Uri("/SilverlightBarcodeAveryBadgesVB;component/MainPage.xaml", System.UriKind.Relative))

        'Name scope
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), System.Windows.Controls.Grid)
        Me.btnPrint = CType(Me.FindName("btnPrint"), System.Windows.Controls.Button)
        Me.btnPrintAll = CType(Me.FindName("btnPrintAll"), System.Windows.Controls.Button)
        Me.btnPrev = CType(Me.FindName("btnPrev"), System.Windows.Controls.Button)
        Me.cboPages = CType(Me.FindName("cboPages"), System.Windows.Controls.ComboBox)
        Me.btnNext = CType(Me.FindName("btnNext"), System.Windows.Controls.Button)
        Me.txtZoom = CType(Me.FindName("txtZoom"), System.Windows.Controls.TextBlock)
        Me.sldZoom = CType(Me.FindName("sldZoom"), System.Windows.Controls.Slider)
        Me.btnZoom = CType(Me.FindName("btnZoom"), System.Windows.Controls.Button)
        Me.scrollViewer1 = CType(Me.FindName("scrollViewer1"), System.Windows.Controls.ScrollViewer)
        Me.backgroundCanvas = CType(Me.FindName("backgroundCanvas"), System.Windows.Controls.Canvas)
    End Sub
End Class
