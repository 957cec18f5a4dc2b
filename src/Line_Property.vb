''' <summary>
''' 各線属性情報をまとめたもの
''' </summary>
Public Structure Line_Property
    ''' <summary>
    ''' These four members hold the line settings; the colour and width setters below change only
    ''' the basic, cross and parallel lines, never Edge_Connect_Pattern.
    ''' </summary>
    Public BasicLine As Line_Basic_Data_Info
    Public CrossLine As Cross_Line_Data_Info
    Public ParallelLine As Parallel_Line_Data_info
    Public Edge_Connect_Pattern As Edge_Connect_Pattern_Data_Info

    ''' <summary>
    ''' 各線の色をすべて同じに
    ''' </summary>
    Public Sub Set_Same_Color_to_LinePat(col As kjmap3.colorARGB)
        '基本線
        Me.BasicLine.SolidLine.Color = col
        '並行線
        Me.ParallelLine.P_CenterLine.SolidLine.Color = col
        'それ以外
        With Me
            ' The solid lines were set directly above; here the optional parts are handled by
            ' index 0 to 5, the same six indexes in the basic, cross and parallel centre-line
            ' lists.
            For iParts As Integer = 0 To 5
                Dim basicParts As kjmap3.OptionalLine_Data_info = .BasicLine.Get_CenterLineParts(iParts)
                Dim crossparts As kjmap3.Optional_X_Line_Data_info = .CrossLine.Get_CrossLineParts(iParts)
                Dim ParallelParts As kjmap3.OptionalLine_Data_info = .ParallelLine.P_CenterLine.Get_CenterLineParts(iParts)

                '基本線のすべて
                basicParts.Color = col
                '交差線のすべて
                crossparts.Color = col
                '並行線のすべて
                ParallelParts.Color = col

                ' Each part is read, changed and written back at the same index through its Set
                ' method, and that write-back is what stores the new colour, so the read, change,
                ' write order must be kept.
                .BasicLine.Set_CenterLineParts(iParts, basicParts)
                .CrossLine.Set_CrossLineParts(iParts, crossparts)
                .ParallelLine.P_CenterLine.Set_CenterLineParts(iParts, ParallelParts)
            Next
        End With
    End Sub

    ''' <summary>
    ''' すべての線種の中での幅を同じに
    ''' </summary>
    Public Sub Set_Same_Width_to_LinePat(Width As Single)
        '基本線
        Me.BasicLine.SolidLine.Width = Width
        '並行線
        Me.ParallelLine.P_CenterLine.SolidLine.Width = Width
        'それ以外
        With Me
            ' Parts 0 to 5 of the basic, cross and parallel lines each get the width.
            For iParts As Integer = 0 To 5
                Dim basicParts As kjmap3.OptionalLine_Data_info = .BasicLine.Get_CenterLineParts(iParts)
                Dim crossparts As kjmap3.Optional_X_Line_Data_info = .CrossLine.Get_CrossLineParts(iParts)
                Dim ParallelParts As kjmap3.OptionalLine_Data_info = .ParallelLine.P_CenterLine.Get_CenterLineParts(iParts)

                basicParts.Width = Width
                crossparts.Width = Width
                ParallelParts.Width = Width

                ' As in the colour setter, every changed part is written back at its own index;
                ' only the Width field of each part changes.
                .BasicLine.Set_CenterLineParts(iParts, basicParts)
                .CrossLine.Set_CrossLineParts(iParts, crossparts)
                .ParallelLine.P_CenterLine.Set_CenterLineParts(iParts, ParallelParts)
            Next
        End With
    End Sub

    ''' <summary>
    ''' 必須またはオプションの線のどれかが表示パターンならTrue
    ''' 並行線は重複を監視
    ''' </summary>
    Public ReadOnly Property Check_Line_PrintPattern
        Get
            ' A parallel line counts only when both P_Line_f and InnerColor_f are set.
            If Me.BasicLine.pattern <> enmLinePattern.InVisible Or Me.CrossLine.XLine_f Or (Me.ParallelLine.P_Line_f And Me.ParallelLine.InnerColor_f) Then
                ' The Or operators do not short-circuit, so all three tests run, and any one that
                ' holds is enough: a basic-line pattern other than InVisible, a cross line, or the
                ' parallel-line pair of flags.
                Return True
            Else
                Return False
            End If
        End Get
    End Property
End Structure
