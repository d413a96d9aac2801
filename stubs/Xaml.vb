' Stand-in for the Windows Runtime: Windows.UI.Xaml's application, window and XAML loading, as a
' plain console host for the app. Only the members that the app calls are here; there is no layout,
' style or drawing.

Namespace Windows.ApplicationModel.Activation

    Public NotInheritable Class LaunchActivatedEventArgs
    End Class

End Namespace

Namespace Windows.UI.Xaml

    Public Delegate Sub ApplicationInitializationCallback(p As ApplicationInitializationCallbackParams)

    Public Delegate Sub RoutedEventHandler(sender As Object, e As RoutedEventArgs)

    Public NotInheritable Class ApplicationInitializationCallbackParams
    End Class

    Public Class RoutedEventArgs
    End Class

    Public Class UIElement
    End Class

    Public Class FrameworkElement
        Inherits UIElement

        ' The elements created from this component's XAML, in document order, and those of them
        ' that have an x:Name.
        Friend ReadOnly Elements As New List(Of FrameworkElement)
        Friend ReadOnly NamedElements As New Dictionary(Of String, FrameworkElement)
        Friend Name As String

        Public Function FindName(name As String) As Object
            Dim element As FrameworkElement = Nothing
            NamedElements.TryGetValue(name, element)
            Return element
        End Function

    End Class

    Public NotInheritable Class Window

        Friend Shared CurrentWindow As Window
        Friend Activated As Boolean

        Public Shared ReadOnly Property Current As Window
            Get
                Return CurrentWindow
            End Get
        End Property

        Public Property Content As UIElement

        Public Sub Activate()
            Activated = True
        End Sub

    End Class

    Public Class Application

        Private Shared _current As Application

        Public Sub New()
            _current = Me
        End Sub

        Public Shared ReadOnly Property Current As Application
            Get
                Return _current
            End Get
        End Property

        Protected Overridable Sub OnLaunched(args As LaunchActivatedEventArgs)
        End Sub

        ''' <summary>
        ''' The host's part: the callback makes the app, which is launched; then the window is
        ''' written after the launch and after each line read, a line naming a button to click,
        ''' until standard input ends.
        ''' </summary>
        Public Shared Sub Start(callback As ApplicationInitializationCallback)
            Window.CurrentWindow = New Window()
            callback(New ApplicationInitializationCallbackParams())
            Current.OnLaunched(New LaunchActivatedEventArgs())
            Dim line As String = ""
            Do
                Dim page = CurrentPage()
                If line <> "" Then
                    Dim button = TryCast(page?.FindName(line), AppBarButton)
                    If button Is Nothing Then
                        Console.WriteLine("No button named " & line)
                    Else
                        button.OnClick()
                    End If
                End If
                If page IsNot Nothing Then
                    For Each element In page.Elements
                        Console.WriteLine(element)
                    Next
                End If
                line = Console.ReadLine()?.Trim()
            Loop While line IsNot Nothing
        End Sub

        ' The page that the activated window shows, in its frame or by itself.
        Private Shared Function CurrentPage() As FrameworkElement
            If Not Window.Current.Activated Then Return Nothing
            Dim frame = TryCast(Window.Current.Content, Frame)
            Return TryCast(If(frame IsNot Nothing, frame.Content, Window.Current.Content), FrameworkElement)
        End Function

        ''' <summary>
        ''' Reads the XAML file that an ms-appx:/// URI names from the app's folder. Each element
        ''' whose type this stand-in holds is created for the component, with its x:Name and plain
        ''' attributes; other elements are walked through.
        ''' </summary>
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri, componentResourceLocation As ComponentResourceLocation)
            Dim file = Path.Combine(AppContext.BaseDirectory, Uri.UnescapeDataString(resourceLocator.AbsolutePath).TrimStart("/"c))
            LoadChildren(DirectCast(component, FrameworkElement), XDocument.Load(file).Root, Nothing)
        End Sub

        Private Shared Sub LoadChildren(component As FrameworkElement, parent As XElement, owner As FrameworkElement)
            For Each node In parent.Elements()
                Dim name = node.Name.LocalName
                Dim grid = TryCast(owner, GridView)
                If grid IsNot Nothing AndAlso name = "GridView.ItemTemplate" Then
                    grid.ItemTemplate = node.Elements().First()
                    Continue For
                End If
                Dim type = GetType(Application).Assembly.GetType("Windows.UI.Xaml.Controls." & name)
                Dim element As FrameworkElement = Nothing
                If type IsNot Nothing Then
                    element = DirectCast(Activator.CreateInstance(type), FrameworkElement)
                    For Each attribute In node.Attributes()
                        If attribute.Name.LocalName = "Name" Then
                            element.Name = attribute.Value
                            component.NamedElements(attribute.Value) = element
                        ElseIf attribute.Name.Namespace = XNamespace.None AndAlso Not attribute.Value.StartsWith("{") Then
                            Dim [property] = type.GetProperty(attribute.Name.LocalName)
                            [property]?.SetValue(element, Convert.ChangeType(attribute.Value, [property].PropertyType))
                        End If
                    Next
                    component.Elements.Add(element)
                End If
                LoadChildren(component, node, If(element, owner))
            Next
        End Sub

    End Class

End Namespace

Namespace Windows.UI.Xaml.Controls.Primitives

    Public Enum ComponentResourceLocation
        Application
    End Enum

End Namespace
