' Stand-in for the Windows Runtime: the Windows.UI.Xaml.Markup interfaces that the app implements.

Namespace Windows.UI.Xaml.Markup

    ''' <summary>
    ''' Windows Runtime's interface has only Connect; InitializeComponent is extra here.
    ''' </summary>
    Public Interface IComponentConnector
        Sub InitializeComponent()
        Sub Connect(connectionId As Integer, target As Object)
    End Interface

    ''' <summary>
    ''' Empty here; Windows Runtime's declares Name, Type, GetValue, SetValue and more.
    ''' </summary>
    Public Interface IXamlMember
    End Interface

    Public Interface IXamlType
        ReadOnly Property UnderlyingType As Type
        ReadOnly Property FullName As String
        ReadOnly Property BaseType As IXamlType
        ReadOnly Property ContentProperty As IXamlMember
        Function GetMember(name As String) As IXamlMember
        ReadOnly Property IsArray As Boolean
        ReadOnly Property IsCollection As Boolean
        ReadOnly Property IsConstructible As Boolean
        ReadOnly Property IsDictionary As Boolean
        ReadOnly Property IsMarkupExtension As Boolean
        ReadOnly Property IsBindable As Boolean
        ReadOnly Property ItemType As IXamlType
        ReadOnly Property KeyType As IXamlType
        Function ActivateInstance() As Object
        Sub AddToMap(instance As Object, key As Object, item As Object)
        Sub AddToVector(instance As Object, item As Object)
        Sub RunInitializer()
        Function CreateFromString(input As String) As Object
        ReadOnly Property IsReturnTypeStub As Boolean
    End Interface

    Public Interface IXamlMetadataProvider
        Function GetXamlType(type As Type) As IXamlType
        Function GetXamlType(fullName As String) As IXamlType
    End Interface

End Namespace
