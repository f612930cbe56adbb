Public Module AppConfig
    ' The subkey under which AppRegistry keeps this library's settings.
    Public Const ProductName As String = "Apy2MyDb"
    ' LoadSetting hands out withheld values when this is True.
    Public DebugMode As Boolean = False
End Module
