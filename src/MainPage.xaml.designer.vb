Option Strict On
Option Explicit On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public NotInheritable Class MainPage
    Inherits Global.Windows.UI.Xaml.Controls.Page
    Implements Global.Windows.UI.Xaml.Markup.IComponentConnector
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents ProgressRing1 As Global.Windows.UI.Xaml.Controls.ProgressRing
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents GridView1 As Global.Windows.UI.Xaml.Controls.GridView
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Private WithEvents openFolderButton As Global.Windows.UI.Xaml.Controls.AppBarButton
    
    Private _contentLoaded As Boolean
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements Global.Windows.UI.Xaml.Markup.IComponentConnector.InitializeComponent
        If (_contentLoaded = true) Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocator As Global.System.Uri = New Global.System.Uri("ms-appx:///MainPage.xaml")
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, resourceLocator, Global.Windows.UI.Xaml.Controls.Primitives.ComponentResourceLocation.Application)
        
        ProgressRing1 = CType(Me.FindName("ProgressRing1"),Global.Windows.UI.Xaml.Controls.ProgressRing)
        GridView1 = CType(Me.FindName("GridView1"),Global.Windows.UI.Xaml.Controls.GridView)
        openFolderButton = CType(Me.FindName("openFolderButton"),Global.Windows.UI.Xaml.Controls.AppBarButton)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements Global.Windows.UI.Xaml.Markup.IComponentConnector.Connect
        Me._contentLoaded = true
    End Sub
End Class
