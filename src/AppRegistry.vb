' Reads and writes string values under a fixed per-user registry root through
' My.Computer.Registry. WriteRegistryValue calls EnsureRegistryValue first, so a missing value is
' created before any write and an unchanged value is not rewritten.
Imports Microsoft.Win32
Imports System
Public Module AppRegistry
    Public Const RootKeyPath As String = "HKEY_CURRENT_USER\Software\Dralano\APPY7"
    ''' <summary>
    ''' Yields defaultValue when the value name or the key is absent.
    ''' </summary>
    Function ReadRegistry(keyPath As String, subKey As String, valueName As String, defaultValue As String) As String
        Return If(My.Computer.Registry.GetValue(keyPath & "\" & subKey, valueName, defaultValue), defaultValue).ToString
    End Function

    ''' <summary>
    ''' A non-empty subKey is used under RootKeyPath. When subKey is empty, the product-name key is
    ''' used unless noProductKey is set.
    ''' </summary>
    Function EnsureRegistryValue(valueName As String, defaultValue As String, Optional subKey As String = "", Optional noProductKey As Boolean = False) As String
        Dim keyPart As String = subKey
        If keyPart = "" Then If Not noProductKey Then keyPart = "\" & AppConfig.ProductName
        If keyPart <> "" Then keyPart = "\" & keyPart

        ' GetValue gives Nothing for a missing value or a missing key. SetValue then creates the
        ' key if needed and stores the default as a string.
        If My.Computer.Registry.GetValue(RootKeyPath & keyPart, valueName, Nothing) Is Nothing Then
            My.Computer.Registry.SetValue(RootKeyPath & keyPart, valueName, defaultValue, RegistryValueKind.String)
            Return defaultValue
        Else
            Return My.Computer.Registry.GetValue(RootKeyPath & keyPart, valueName, defaultValue).ToString
        End If
    End Function

    Sub WriteRegistryValue(valueName As String, newValue As String, Optional subKey As String = "", Optional noProductKey As Boolean = False)
        Dim keyPart As String = subKey
        If keyPart = "" Then If Not noProductKey Then keyPart = "\" & AppConfig.ProductName
        If keyPart <> "" Then keyPart = "\" & keyPart

        Dim currentValue As String = EnsureRegistryValue(valueName, "", subKey, noProductKey)
        ' A missing value was just created empty, so writing an empty newValue ends here.
        If currentValue = newValue Then Exit Sub
        My.Computer.Registry.SetValue(RootKeyPath & keyPart, valueName, newValue, RegistryValueKind.String)
    End Sub

End Module
