''' <summary>
''' Layout of a range area, in the order of the combo items 行式/列式/行列式, so a combo index casts to it.
''' </summary>
Public Enum ATType As Integer
    Row = 0
    Col = 1
    RC = 2
End Enum

''' <summary>
''' What a field range stands for: a whole area, one header row (R) or one header column (C).
''' </summary>
Public Enum RngType As Integer
    Area = 0
    R = 1
    C = 2
End Enum
