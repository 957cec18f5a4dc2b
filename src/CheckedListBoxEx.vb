''' <summary>
''' CheckedListBoxの拡張
''' </summary>
Public Class CheckedListBoxEx
    Inherits CheckedListBox

    ''' <summary>
    ''' Trueの間はItemCheckイベントを発生させない
    ''' </summary>
    Public Property EventStop As Boolean

    Protected Overrides Sub OnItemCheck(ice As ItemCheckEventArgs)
        ' Skipping the base call means no ItemCheck handler runs while EventStop is True.
        If EventStop Then Exit Sub
        MyBase.OnItemCheck(ice)
    End Sub
End Class
