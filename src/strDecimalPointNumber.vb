Public Structure strDecimalPointNumber
    ''' <summary>
    ''' Each part is an Integer, so neither can exceed 2147483647.
    ''' </summary>
    Dim Left_Of_Decimal_Point As Integer
    Dim Right_Of_Decimal_Point As Integer
End Structure
