Option Strict On
Option Explicit On


Partial Public Class Application
    Inherits System.Windows.Application

    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent()
        
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Me.StartupUri = New System.Uri("Views\MainWindow.xaml", System.UriKind.Relative)
        
        System.Windows.Application.LoadComponent(Me, New System.Uri("/Accu-Gold 2;component/application.xaml", System.UriKind.Relative))
    End Sub
    
    '''<summary>
    '''Application Entry Point.
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.STAThreadAttribute()>  _
    Public Shared Sub Main()
        Dim splashScreen As System.Windows.SplashScreen = New System.Windows.SplashScreen("designresources/ag_splashscreen.png")
        splashScreen.Show(true)
        Dim app As Talbelia.AccuGold.UI.Application = New Talbelia.AccuGold.UI.Application
        app.InitializeComponent
        app.Run
    End Sub
End Class
