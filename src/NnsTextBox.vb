Namespace NnsTextBox

    ''' <summary>A TextBox that shows numeric text in NnsFormat when it is left, e.g. "#,##0".</summary>
    Public Class NnsTextBox
        Inherits TextBox

        Public NnsFormat As String = ""

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If NnsFormat <> "" AndAlso IsNumeric(Text) Then
                Text = Format(CDec(Text), NnsFormat)
            End If
            MyBase.OnLeave(e)
        End Sub

    End Class

End Namespace
