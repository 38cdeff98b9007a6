''' <summary>The dialog's header strip: shows the slots of mcntHP_NAME that are set.</summary>
Public Class CntHP
    Inherits FlowLayoutPanel

    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
        ' ReDim empties all 12 slots, so only names set after Init appear.
        ReDim mcntHP_NAME(11)
        Dock = DockStyle.Top
        Height = 34
        BackColor = Color.Navy
    End Sub

    Public Sub mcntHP_Disp()
        Controls.Clear()
        For Each strName As String In mcntHP_NAME
            ' Empty and Nothing slots are skipped; the others appear left to right in slot order.
            If Len(strName) > 0 Then
                Controls.Add(New Label With {.Text = strName, .AutoSize = True, .ForeColor = Color.White, .Margin = New Padding(8, 10, 8, 0)})
            End If
        Next
    End Sub

End Class
