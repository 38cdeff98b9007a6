''' <summary>
''' The dialog's function-key panel: the message line, a progress bar, F1–F12 (1–12) and the Shift
''' layer (13–24). Clicking a key does what pressing it does; the keys take no focus.
''' </summary>
Public Class CntFP
    Inherits Panel

    ''' <summary>
    ''' Every array here has 25 elements; index n is key n (1–24), and index 0 is not touched by the
    ''' loops below.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' Element 0 is the current value and element 1 the maximum; cntsubFP_Disp(6) reads both.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer
    Public mlblKey(24) As Label
    Private mlblMsg As New Label With {.Bounds = New Rectangle(4, 4, 560, 20), .ForeColor = Color.Red}
    Private mpbrBar As New ProgressBar With {.Bounds = New Rectangle(570, 4, 210, 18), .Visible = False}

    Public Sub mcntFP_Init()
        Dock = DockStyle.Bottom
        Height = 116
        Controls.Add(mlblMsg)
        Controls.Add(mpbrBar)
        For intI As Integer = 1 To 24
            ' A per-iteration copy, so each Click lambda keeps its own key number rather than
            ' sharing the loop variable.
            Dim intKey As Integer = intI
            ' Key n goes to column (n-1) Mod 12 and row (n-1) \ 12. For key 14 that is column 1,
            ' row 1: x = 4 + 65 = 69 and y = 30 + 42 = 72, so the Shift layer forms the second
            ' row.
            mlblKey(intI) = New Label With {.Bounds = New Rectangle(4 + ((intI - 1) Mod 12) * 65, 30 + ((intI - 1) \ 12) * 42, 62, 38),
                .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter, .Visible = False}
            ' A click goes through the form's psbFkey, so it passes the same Fkey check as the
            ' keyboard; the panel must sit on a Frmプリント範囲 for the cast to succeed.
            AddHandler mlblKey(intI).Click, Sub() CType(FindForm(), Frmプリント範囲).psbFkey(intKey)
            Controls.Add(mlblKey(intI))
        Next
    End Sub

    ''' <summary>1 shows the keys, 5 the message line, 6 the progress bar.</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For intI As Integer = 1 To 24
                    mlblKey(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    mlblKey(intI).BackColor = mcntFPcolBColor(intI)
                    mlblKey(intI).ForeColor = mcntFPcolFColor(intI)
                    ' A key whose lower name is empty or Nothing (Len gives 0) stays hidden, even
                    ' if its upper name is set.
                    mlblKey(intI).Visible = Len(mcntFPstrB_NAME(intI)) > 0
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                mpbrBar.Maximum = mcntFPintPbar(1)
                ' The value is clamped to the maximum because ProgressBar throws when Value
                ' exceeds Maximum; for example, 150 of 100 shows as 100.
                mpbrBar.Value = Math.Min(mcntFPintPbar(0), mcntFPintPbar(1))
                ' A maximum of 0 or less hides the bar.
                mpbrBar.Visible = mcntFPintPbar(1) > 0
        End Select
    End Sub

End Class
