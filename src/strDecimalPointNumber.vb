''' <summary>
''' Stores the two sides of a decimal point as separate Integer fields.
''' </summary>
Public Structure strDecimalPointNumber
    Dim Left_Of_Decimal_Point As Integer
    Dim Right_Of_Decimal_Point As Integer
End Structure
