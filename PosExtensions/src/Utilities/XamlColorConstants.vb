' Shared hex color strings, each in #RRGGBB form with two hex digits per channel.
Namespace Utilities
Public Class XamlColorConstants
    Public Const HTMLColorWhite = "#FFFFFF"
    Public Const HTMLColorBlack = "#000000"

    Public Const HTMLColorRed = "#FF0000"
    Public Const HTMLColorYellow = "#FFFF00"

End Class
End Namespace
