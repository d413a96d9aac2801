' Stand-in for the WinRT XAML Toolkit, which is not served for this platform: it holds no toolkit
' types, so its metadata provider finds none.

Namespace WinRTXamlToolkit.WinRTXamlToolkit_XamlTypeInfo

    Public NotInheritable Class XamlMetaDataProvider
        Implements IXamlMetadataProvider

        Public Function GetXamlType(type As Type) As IXamlType Implements IXamlMetadataProvider.GetXamlType
            Return Nothing
        End Function

        Public Function GetXamlType(fullName As String) As IXamlType Implements IXamlMetadataProvider.GetXamlType
            Return Nothing
        End Function

    End Class

End Namespace
