' Lists the color scheme choices, numbered from Windows 0 to Custom 4.
Namespace ToolSettings.ColorSchemes
Public Enum ColorSchemaTypes
    Windows
    Blue
    Silver
    Black
    Custom
End Enum
End Namespace
