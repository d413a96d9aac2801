' Stand-in for the Windows Runtime: the Windows.UI.Xaml.Controls that the app uses. Each control
' writes itself as its line of the console window.

Namespace Windows.UI.Xaml.Controls

    Public Class UserControl
        Inherits FrameworkElement
    End Class

    Public Class Page
        Inherits UserControl
    End Class

    Public Class Frame
        Inherits FrameworkElement

        Public Property Content As Object

        ''' <summary>
        ''' Makes the page as the framework does: through the app's own IXamlMetadataProvider.
        ''' </summary>
        Public Function Navigate(sourcePageType As Type) As Boolean
            Dim provider = DirectCast(Application.Current, IXamlMetadataProvider)
            Content = provider.GetXamlType(sourcePageType).ActivateInstance()
            Return True
        End Function

    End Class

    Public Class AppBarButton
        Inherits FrameworkElement

        Public Property Label As String

        Public Event Click As RoutedEventHandler

        Friend Sub OnClick()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub

        Public Overrides Function ToString() As String
            Return $"AppBarButton {Name}: {Label}"
        End Function

    End Class

    Public Class ProgressRing
        Inherits FrameworkElement

        Public Property IsActive As Boolean
        Public Property IsEnabled As Boolean = True

        Public Overrides Function ToString() As String
            Return $"ProgressRing {Name}: IsActive={IsActive}"
        End Function

    End Class

    Public Class GridView
        Inherits FrameworkElement

        Public Property ItemsSource As Object

        ' The DataTemplate element of the XAML.
        Friend ItemTemplate As XElement

        ''' <summary>
        ''' The grid's line, then each item shown through the ItemTemplate, a {Binding Path} read
        ''' from the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim items = If(TryCast(ItemsSource, IEnumerable), Array.Empty(Of Object)()).Cast(Of Object)().ToList()
            Dim text As New StringBuilder($"GridView {Name}: {items.Count} items")
            For Each item In items
                For Each shown In ItemTemplate.Descendants()
                    text.AppendLine().Append("  ").Append(shown.Name.LocalName)
                    For Each attribute In shown.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration)
                        Dim value As Object = attribute.Value
                        If attribute.Value.StartsWith("{Binding") Then
                            Dim bindingPath = attribute.Value.Substring(8).TrimEnd("}"c).Trim()
                            If bindingPath.StartsWith("Path=") Then bindingPath = bindingPath.Substring(5)
                            value = CallByName(item, bindingPath, CallType.Get)
                        End If
                        text.Append($" {attribute.Name.LocalName}={value}")
                    Next
                Next
            Next
            Return text.ToString()
        End Function

    End Class

End Namespace
