' Gathers byte-sized numeric codes and one size value as Friend constants, so code in this
' assembly can use them by name instead of repeating literals.
Option Explicit On
Option Strict On

Imports System

Friend Class CommConstants
    ''' <summary>
    ''' Each code is typed as Byte, with values from 11 to 99, and each name ends in its own value,
    ''' so changing a value would leave its name misleading.
    ''' </summary>
    Friend Const Code11 As Byte = 11
    Friend Const Code12 As Byte = 12
    Friend Const Code13 As Byte = 13
    Friend Const Code14 As Byte = 14
    Friend Const Code15 As Byte = 15
    Friend Const Code16 As Byte = 16
    Friend Const Code17 As Byte = 17
    Friend Const Code19 As Byte = 19
    Friend Const Code61 As Byte = 61
    Friend Const Code62 As Byte = 62
    Friend Const Code63 As Byte = 63
    Friend Const Code64 As Byte = 64
    Friend Const Code65 As Byte = 65
    Friend Const Code66 As Byte = 66
    Friend Const Code71 As Byte = 71
    Friend Const Code72 As Byte = 72
    Friend Const Code73 As Byte = 73
    Friend Const Code74 As Byte = 74
    Friend Const Code76 As Byte = 76
    Friend Const Code77 As Byte = 77
    Friend Const Code78 As Byte = 78
    Friend Const Code79 As Byte = 79
    Friend Const Code82 As Byte = 82
    Friend Const Code83 As Byte = 83
    Friend Const Code84 As Byte = 84
    Friend Const Code85 As Byte = 85
    Friend Const Code86 As Byte = 86
    Friend Const Code91 As Byte = 91
    Friend Const Code90 As Byte = 90
    Friend Const Code89 As Byte = 89
    Friend Const Code88 As Byte = 88
    Friend Const Code92 As Byte = 92
    Friend Const Code93 As Byte = 93
    Friend Const Code94 As Byte = 94
    Friend Const Code95 As Byte = 95
    Friend Const Code96 As Byte = 96
    Friend Const Code99 As Byte = 99
    ''' <summary>
    ''' Unlike the codes above, this is an Integer, so it can serve as a count or length well beyond
    ''' the Byte range.
    ''' </summary>
    Friend Const Size1024 As Integer = 1024
End Class
