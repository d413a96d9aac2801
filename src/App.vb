''' <summary>
''' The app: on launch it shows MainPage in a Frame of the window. The XAML framework finds and
''' activates the app's types through it, as IXamlMetadataProvider.
''' </summary>
Public NotInheritable Class App
    Inherits Application
    Implements IXamlMetadataProvider

    Private ReadOnly _provider As New Lazy(Of FolderImageShow_XamlTypeInfo.XamlTypeInfoProvider)

    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Dim rootFrame As New Frame()
        Window.Current.Content = rootFrame
        rootFrame.Navigate(GetType(MainPage))
        Window.Current.Activate()
    End Sub

    Public Function GetXamlType(type As Type) As IXamlType Implements IXamlMetadataProvider.GetXamlType
        Return _provider.Value.GetXamlTypeByType(type)
    End Function

    Public Function GetXamlType(fullName As String) As IXamlType Implements IXamlMetadataProvider.GetXamlType
        Return _provider.Value.GetXamlTypeByName(fullName)
    End Function

End Class
