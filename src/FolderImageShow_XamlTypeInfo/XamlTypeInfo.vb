' Resolves XAML type names and CLR types to IXamlType descriptions for the app's markup, through a
' provider that caches each result. A lookup checks its cache first, then a three-entry table of
' names and matching CLR types that is filled on first use; the table index selects how
' CreateXamlType builds the description. Types missing from the table, and stub user types, are
' then asked of a list of other metadata providers. XamlSystemBaseType carries only a name and a
' CLR type for framework types, while XamlUserType adds a base type and an activator so MainPage
' can be constructed. Member lookups use their own cache, but member creation yields nothing.
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Markup
Imports System
Imports System.Collections.Generic
Imports System.Reflection

Namespace FolderImageShow_XamlTypeInfo
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class XamlTypeInfoProvider

        ''' <summary>
        ''' Both caches receive every resolved type together, keyed by its FullName and by its
        ''' UnderlyingType, so a type found by one lookup is returned by the other without
        ''' rebuilding.
        ''' </summary>
        Private _xamlTypeCacheByName As Dictionary(Of String, IXamlType) = New Dictionary(Of String, IXamlType)()
        Private _xamlTypeCacheByType As Dictionary(Of Type, IXamlType) = New Dictionary(Of Type, IXamlType)()
        ''' <summary>
        ''' Keyed by the full member name string passed to GetMemberByLongName.
        ''' </summary>
        Private _xamlMembers As Dictionary(Of String, IXamlMember) = New Dictionary(Of String, IXamlMember)()

        ''' <summary>
        ''' Upper bound 2 gives three slots; index i here pairs with index i of _typeTable and with
        ''' Case i in CreateXamlType, so all three must stay in step when a type is added.
        ''' </summary>
        Private _typeNameTable() As String = New String (2) {}

        Private _typeTable() As Type = New Type (2) {}

        ''' <summary>
        ''' Resolves a CLR type in this order: type cache, own table, then other providers; a result
        ''' that is not Nothing is cached under both keys.
        ''' </summary>
        Public Function GetXamlTypeByType(ByVal type As Type) As IXamlType

            Dim xamlType As IXamlType = Nothing
            If (_xamlTypeCacheByType.TryGetValue(type, xamlType)) Then
                Return xamlType
            End If

            '' Type index in the table if found. -1 if not found.
            Dim index As Integer = LookupTypeIndexByType(type)
            If (index <> -1) Then
                xamlType = CreateXamlType(index)
            End If

            '' For future - If this type is not found in our table or if it is a stub,
            '' if there are alternate metadata mechanisms we try them here.
            Dim userType As XamlUserType = TryCast(xamlType, XamlUserType)
            ' Only a XamlUserType is asked IsReturnTypeStub; the TryCast keeps this check off
            ' XamlSystemBaseType, whose IsReturnTypeStub throws NotImplementedException.
            If xamlType Is Nothing OrElse (userType IsNot Nothing AndAlso userType.IsReturnTypeStub) Then
                Dim otherMetadataProviderType As IXamlType = CheckOtherMetadataProvidersForType(type)
                'if the other provider had a non-stub type, replace 
                'if it had a stub type, then replace only if we have nothing yet
                If otherMetadataProviderType IsNot Nothing Then
                    ' A constructible type from another provider always wins; a non-constructible
                    ' one is used only when the table produced nothing, so a table stub is kept
                    ' over an equally non-constructible outside type.
                    If otherMetadataProviderType.IsConstructible OrElse xamlType Is Nothing Then
                        xamlType = otherMetadataProviderType
                    End If
                End If
            End If

            '' Add our new found type to the cache before we return.
            If (xamlType IsNot Nothing) Then
                ' For MainPage this runs after the nested Page lookup inside CreateXamlType has
                ' already cached Page, so the caches hold Page first and MainPage second.
                _xamlTypeCacheByName.Add(xamlType.FullName, xamlType)
                _xamlTypeCacheByType.Add(xamlType.UnderlyingType, xamlType)
            End If

            ' When neither the table nor any other provider knows the type, Nothing is returned
            ' and nothing is cached, so a later call repeats the whole search.
            Return xamlType

        End Function

        Public Function GetXamlTypeByName(ByVal typeName As String) As IXamlType

            ' Null or empty names are rejected before the cache lookup, since a Dictionary key
            ' cannot be Nothing.
            If String.IsNullOrEmpty(typeName) Then
                Return Nothing
            End If

            Dim xamlType As IXamlType = Nothing
            ' Names match exactly: the dictionary uses the default ordinal string comparer and the
            ' table uses CompareOrdinal, so "folderimageshow.mainpage" finds nothing.
            If (_xamlTypeCacheByName.TryGetValue(typeName, xamlType)) Then
                Return xamlType
            End If

            '' Type index in the table if found. -1 if not found.
            Dim index As Integer = LookupTypeIndexByName(typeName)
            If (index <> -1) Then
                xamlType = CreateXamlType(index)
            End If

            '' For future - If this type is not found in our table or if it is a stub,
            '' if there are alternate metadata mechanisms we try them here.
            Dim userType As XamlUserType = TryCast(xamlType, XamlUserType)
            If xamlType Is Nothing OrElse (userType IsNot Nothing AndAlso userType.IsReturnTypeStub) Then
                Dim otherMetadataProviderType As IXamlType = CheckOtherMetadataProvidersForName(typeName)
                'if the other provider had a non-stub type, replace 
                'if it had a stub type, then replace only if we have nothing yet
                If otherMetadataProviderType IsNot Nothing Then
                    If otherMetadataProviderType.IsConstructible OrElse xamlType Is Nothing Then
                        xamlType = otherMetadataProviderType
                    End If
                End If
            End If

            '' Add our new found type to the cache before we return.
            If (xamlType IsNot Nothing) Then
                _xamlTypeCacheByName.Add(xamlType.FullName, xamlType)
                _xamlTypeCacheByType.Add(xamlType.UnderlyingType, xamlType)
            End If

            Return xamlType

        End Function

        ''' <summary>
        ''' Caches only results that are not Nothing; because CreateXamlMember returns Nothing,
        ''' every call with a non-empty name ends in Nothing and nothing is stored.
        ''' </summary>
        Public Function GetMemberByLongName(ByVal longMemberName As String) As IXamlMember

            If String.IsNullOrEmpty(longMemberName) Then
                Return Nothing
            End If

            Dim xamlMember As IXamlMember = Nothing
            If (_xamlMembers.TryGetValue(longMemberName, xamlMember)) Then
                Return xamlMember
            End If

            xamlMember = CreateXamlMember(longMemberName)

            If (xamlMember IsNot Nothing) Then
                _xamlMembers.Add(longMemberName, xamlMember)
            End If

            Return xamlMember

        End Function

        ' We will initialize type tables once for quick lookup by index. Each type has a type name
        ' and an underlying type. This function would be called at most once per 
        ' loading of the projection.
        Private Sub InitTypeTables()

            ' The name and the type at each index describe the same type, e.g. index 1 holds both
            ' "Windows.UI.Xaml.Controls.Page" and GetType(Page).
            _typeNameTable(0) = "FolderImageShow.MainPage"
            _typeNameTable(1) = "Windows.UI.Xaml.Controls.Page"
            _typeNameTable(2) = "Windows.UI.Xaml.Controls.UserControl"

            _typeTable(0) = GetType(Global.FolderImageShow.MainPage)
            _typeTable(1) = GetType(Global.Windows.UI.Xaml.Controls.Page)
            _typeTable(2) = GetType(Global.Windows.UI.Xaml.Controls.UserControl)

        End Sub

        Private Function LookupTypeIndexByName(ByVal typeName As String) As Integer

            ' Slot 0 doubles as the initialized flag: it is Nothing only before InitTypeTables
            ' runs, and each lookup tests its own table's slot 0 because either lookup may run
            ' first.
            If (Object.ReferenceEquals(_typeNameTable(0), Nothing)) Then
                InitTypeTables()
            End If

            ' Linear scan over the three entries; e.g. "Windows.UI.Xaml.Controls.UserControl"
            ' matches at i = 2, and a name not in the table falls through to -1.
            For i As Integer = 0 To _typeNameTable.Length - 1

                If (0 = String.CompareOrdinal(_typeNameTable(i), typeName)) Then
                    Return i
                End If

            Next

            Return -1

        End Function

        Private Function LookupTypeIndexByType(ByVal type As Global.System.Type) As Integer

            If (Object.ReferenceEquals(_typeTable(0), Nothing)) Then
                InitTypeTables()
            End If

            For i As Integer = 0 To _typeTable.Length - 1

                ' Object.Equals compares the Type objects, so only the exact type matches; a
                ' subclass of Page returns -1, not 1.
                If (Object.Equals(type, _typeTable(i))) Then
                    Return i
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Stored as the Activator of the index-0 XamlUserType, so ActivateInstance on the MainPage
        ''' type runs this parameterless constructor.
        ''' </summary>
        Private Function Activate_0_MainPage() As Object
            Return New Global.FolderImageShow.MainPage()
        End Function

        ''' <summary>
        ''' Expects an index from one of the lookup functions, 0 to 2; any other value throws
        ''' IndexOutOfRangeException on the table reads before the Select is reached.
        ''' </summary>
        Private Function CreateXamlType(ByVal typeIndex As Integer) As IXamlType

            Dim xamlType As XamlSystemBaseType = Nothing
            Dim userType As XamlUserType
            Dim typeName As String = _typeNameTable(typeIndex)
            Dim type As Type = _typeTable(typeIndex)

            Select Case typeIndex

                Case 0  '' FolderImageShow.MainPage
                    ' The base type is resolved through GetXamlTypeByName, which on first use
                    ' recurses into CreateXamlType(1) and caches Page before MainPage is finished.
                    userType = New XamlUserType(Me, typeName, type, GetXamlTypeByName("Windows.UI.Xaml.Controls.Page"))
                    userType.Activator = AddressOf Activate_0_MainPage
                    xamlType = userType

                Case 1  '' Windows.UI.Xaml.Controls.Page
                    ' Framework types get only a name and a CLR type, so asking them for
                    ' IsConstructible, BaseType or any other member throws
                    ' NotImplementedException.
                    xamlType = New XamlSystemBaseType(typeName, type)

                Case 2  '' Windows.UI.Xaml.Controls.UserControl
                    xamlType = New XamlSystemBaseType(typeName, type)

            End Select

            Return xamlType
        End Function

        Private _otherProviders As List(Of IXamlMetadataProvider) = Nothing
        ''' <summary>
        ''' Built on first access and then reused, so the other provider is created once per
        ''' XamlTypeInfoProvider instance.
        ''' </summary>
        Private ReadOnly Property OtherProviders As List(Of IXamlMetadataProvider)
            Get
                If (_otherProviders Is Nothing) Then
                    _otherProviders = New List(Of IXamlMetadataProvider)
                    Dim provider As New global.WinRTXamlToolkit.WinRTXamlToolkit_XamlTypeInfo.XamlMetaDataProvider
                    _otherProviders.Add(provider)
                End If
                Return _otherProviders
            End Get
        End Property
        ''' <summary>
        ''' Returns the first constructible type any provider reports; otherwise the last
        ''' non-constructible one seen, or Nothing if every provider returns Nothing.
        ''' </summary>
        Private Function CheckOtherMetadataProvidersForName(ByVal typeName As String) As IXamlType
            Dim otherXamlType As IXamlType = Nothing
            Dim returnValue As IXamlType = Nothing
            For Each provider As IXamlMetadataProvider In OtherProviders
                otherXamlType = provider.GetXamlType(typeName)
                If otherXamlType IsNot Nothing Then
                    If otherXamlType.IsConstructible Then
                        Return otherXamlType
                    Else
                        returnValue = otherXamlType
                    End If
                End If
            Next
            Return returnValue
        End Function

        ''' <summary>
        ''' Same search as CheckOtherMetadataProvidersForName, asking each provider by CLR type
        ''' instead of by name.
        ''' </summary>
        Private Function CheckOtherMetadataProvidersForType(ByVal t As type) As IXamlType
            Dim otherXamlType As IXamlType = Nothing
            Dim returnValue As IXamlType = Nothing
            For Each provider As IXamlMetadataProvider In OtherProviders
                otherXamlType = provider.GetXamlType(t)
                If otherXamlType IsNot Nothing Then
                    If otherXamlType.IsConstructible Then
                        Return otherXamlType
                    Else
                        returnValue = otherXamlType
                    End If
                End If
            Next
            Return returnValue
        End Function

        Private Function CreateXamlMember(ByVal longMemberName As String) As XamlMember
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Holds a framework type's name and CLR type; only FullName and UnderlyingType return values,
    ''' and every other IXamlType member throws NotImplementedException unless a subclass overrides
    ''' it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.Windows.UI.Xaml.Build.Tasks", "4.0.0.0")> _
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Class XamlSystemBaseType
        Implements IXamlType

        Private _fullName As String
        Private _underlyingType As System.Type

        Sub New(ByVal fullName As String, ByVal underlyingType As Type)
            _fullName = fullName
            _underlyingType = underlyingType
        End Sub

        Public ReadOnly Property UnderlyingType() As Type Implements IXamlType.UnderlyingType
            Get
                Return _underlyingType
            End Get
        End Property

        Public Overridable ReadOnly Property FullName() As String Implements IXamlType.FullName
            Get
                Return _fullName
            End Get
        End Property

        Public Overridable ReadOnly Property BaseType() As IXamlType Implements IXamlType.BaseType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property ContentProperty() As IXamlMember Implements IXamlType.ContentProperty
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable Function GetMember(name As String) As IXamlMember Implements IXamlType.GetMember
            Throw New NotImplementedException()
        End Function

        Public Overridable ReadOnly Property IsArray() As Boolean Implements IXamlType.IsArray
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property IsCollection() As Boolean Implements IXamlType.IsCollection
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property IsConstructible() As Boolean Implements IXamlType.IsConstructible
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property IsDictionary() As Boolean Implements IXamlType.IsDictionary
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property IsMarkupExtension() As Boolean Implements IXamlType.IsMarkupExtension
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property IsBindable() As Boolean Implements IXamlType.IsBindable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property ItemType() As IXamlType Implements IXamlType.ItemType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable ReadOnly Property KeyType() As IXamlType Implements IXamlType.KeyType
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Overridable Function ActivateInstance() As Object Implements IXamlType.ActivateInstance
            Throw New NotImplementedException()
        End Function

        Public Overridable Sub AddToMap(instance As Object, key As Object, item As Object) Implements IXamlType.AddToMap
            Throw New NotImplementedException()
        End Sub

        Public Overridable Sub AddToVector(instance As Object, item As Object) Implements IXamlType.AddToVector
            Throw New NotImplementedException()
        End Sub

        Public Overridable Sub RunInitializer() Implements IXamlType.RunInitializer
            Throw New NotImplementedException()
        End Sub

        Public Overridable Function CreateFromString(input As String) As Object Implements IXamlType.CreateFromString
            Throw New NotImplementedException()
        End Function

        Public Overridable ReadOnly Property IsReturnTypeStub() As Boolean Implements IXamlType.IsReturnTypeStub
            Get
                Throw New NotImplementedException()
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A type of this app: the base type that it was given, and an Activator that makes its
    ''' instances.
    ''' </summary>
    Class XamlUserType
        Inherits XamlSystemBaseType

        Private _baseType As IXamlType

        Sub New(ByVal provider As XamlTypeInfoProvider, ByVal fullName As String, ByVal fullType As Type, ByVal baseType As IXamlType)
            MyBase.New(fullName, fullType)
            _baseType = baseType
        End Sub

        ''' <summary>
        ''' IsConstructible is True exactly when this is set, and ActivateInstance invokes it to
        ''' build each new instance.
        ''' </summary>
        Public Property Activator As Func(Of Object)

        Public Overrides ReadOnly Property BaseType() As IXamlType
            Get
                Return _baseType
            End Get
        End Property

        Public Overrides ReadOnly Property IsConstructible() As Boolean
            Get
                Return Activator IsNot Nothing
            End Get
        End Property

        Public Overrides Function ActivateInstance() As Object
            Return Activator.Invoke()
        End Function

        ''' <summary>
        ''' No type of this app's table stands only as a member's return type, so none is a stub.
        ''' </summary>
        Public Overrides ReadOnly Property IsReturnTypeStub() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A member of a type of this app. The app's types declare no members, so CreateXamlMember
    ''' makes none.
    ''' </summary>
    Class XamlMember
        Implements IXamlMember
    End Class

End Namespace
