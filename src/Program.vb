' Starts the XAML application on a multithreaded apartment thread, and its start callback
' constructs App.
Imports System
Imports Windows.ApplicationModel.Activation
Imports Windows.UI.Xaml

Public Class Program

    <MTAThread()>
    Shared Sub Main(ByVal args As String())
        Application.Start(AddressOf Program.StartApp)
    End Sub

    Private Shared Sub StartApp(p As ApplicationInitializationCallbackParams)
        Dim app As New App()
    End Sub

End Class
