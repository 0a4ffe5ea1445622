' Declares three integer enumerations whose explicit values all start at 1, so no member of any of
' them equals zero.
Option Explicit On
Public Enum GrmIType As Integer
    tFunction = 1
    tSet = 2
    tObject = 3
    tRange = 4
    tNumber = 5
    tString = 6
    tVariant = 7
    tExpress = 8
    tColor = 9
    tBool = 10
    tNone = 11
End Enum
Public Enum HText_Action As Integer
    Add = 1
    Replace = 2
    None = 3
End Enum

Public Enum shItemClass As Integer
    Info = 1
    Var = 2
End Enum
