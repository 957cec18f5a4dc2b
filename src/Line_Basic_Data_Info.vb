''' <summary>
''' 基本線（実線と、破線を構成する６つの部分）
''' </summary>
Public Structure Line_Basic_Data_Info
    ''' <summary>
    ''' Nothing in this structure reads pattern; both the solid line and the six parts are stored
    ''' whatever its value.
    ''' </summary>
    Dim pattern As enmLinePattern
    Dim SolidLine As SolidLine_Data_Info
    ''' <summary>
    ''' The six parts are plain fields, so copying this structure also copies all six parts. With an
    ''' array field, the copies would share one array.
    ''' </summary>
    Dim CenterLineParts0 As OptionalLine_Data_info
    Dim CenterLineParts1 As OptionalLine_Data_info
    Dim CenterLineParts2 As OptionalLine_Data_info
    Dim CenterLineParts3 As OptionalLine_Data_info
    Dim CenterLineParts4 As OptionalLine_Data_info
    Dim CenterLineParts5 As OptionalLine_Data_info

    ''' <summary>
    ''' n from 0 to 4 returns its own part. Any other value, including negatives and numbers above
    ''' 5, falls to CenterLineParts5, so no index throws. For example, n = 9 returns part 5.
    ''' </summary>
    Public Function Get_CenterLineParts(ByVal n As Integer) As OptionalLine_Data_info
        Select Case n
            Case 0 : Return CenterLineParts0
            Case 1 : Return CenterLineParts1
            Case 2 : Return CenterLineParts2
            Case 3 : Return CenterLineParts3
            Case 4 : Return CenterLineParts4
            Case Else : Return CenterLineParts5
        End Select
    End Function

    ''' <summary>
    ''' Uses the same fallback as Get_CenterLineParts: any n outside 0 to 4 overwrites
    ''' CenterLineParts5. Because this is a structure, calling it on a copy, such as a value read
    ''' from a property, changes only that copy.
    ''' </summary>
    Public Sub Set_CenterLineParts(ByVal n As Integer, ByVal value As OptionalLine_Data_info)
        Select Case n
            Case 0 : CenterLineParts0 = value
            Case 1 : CenterLineParts1 = value
            Case 2 : CenterLineParts2 = value
            Case 3 : CenterLineParts3 = value
            Case 4 : CenterLineParts4 = value
            Case Else : CenterLineParts5 = value
        End Select
    End Sub
End Structure

''' <summary>
''' 線に交差する記号（６つの部分）
''' </summary>
Public Structure Cross_Line_Data_Info
    ''' <summary>
    ''' Neither Get_CrossLineParts nor Set_CrossLineParts reads this flag; the parts are stored and
    ''' returned whether it is True or False.
    ''' </summary>
    Dim XLine_f As Boolean
    Dim XLineParts0 As Optional_X_Line_Data_info
    Dim XLineParts1 As Optional_X_Line_Data_info
    Dim XLineParts2 As Optional_X_Line_Data_info
    Dim XLineParts3 As Optional_X_Line_Data_info
    Dim XLineParts4 As Optional_X_Line_Data_info
    Dim XLineParts5 As Optional_X_Line_Data_info

    ''' <summary>
    ''' Follows the same index rule as Get_CenterLineParts: 0 to 4 select their own part, and every
    ''' other value returns XLineParts5.
    ''' </summary>
    Public Function Get_CrossLineParts(ByVal n As Integer) As Optional_X_Line_Data_info
        Select Case n
            Case 0 : Return XLineParts0
            Case 1 : Return XLineParts1
            Case 2 : Return XLineParts2
            Case 3 : Return XLineParts3
            Case 4 : Return XLineParts4
            Case Else : Return XLineParts5
        End Select
    End Function

    ''' <summary>
    ''' Any other index, for example n = -1 or n = 6, overwrites XLineParts5.
    ''' </summary>
    Public Sub Set_CrossLineParts(ByVal n As Integer, ByVal value As Optional_X_Line_Data_info)
        Select Case n
            Case 0 : XLineParts0 = value
            Case 1 : XLineParts1 = value
            Case 2 : XLineParts2 = value
            Case 3 : XLineParts3 = value
            Case 4 : XLineParts4 = value
            Case Else : XLineParts5 = value
        End Select
    End Sub
End Structure

''' <summary>
''' 線の端点と接合部の形
''' </summary>
Public Structure Edge_Connect_Pattern_Data_Info
    Dim Edge_Pattern As enmEdge_Pattern
    Dim Join_Pattern As enmJoinPattern
    Dim MiterLimitValue As Single
End Structure
