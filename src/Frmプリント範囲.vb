Imports Oracle.DataAccess.Client

''' <summary>
''' The shared input dialog: header, the item boxes laid out from gudt項目Data, the radio and check
''' groups, and the function keys. The From box of the item whose Index is n is control 2n-1 in
''' the Got, Lost, TxtIn and Txtchg events.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public mstr画面定義_File As String
    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As ボックス項目Data
    Public gudtラジオボックス項目Data() As ボックス項目Data
    Public gudt項目Data() As 項目Data
    ''' <summary>
    ''' Fkey(n) allows key n (1–24). psbFkey checks it on every press, and subFkey_Function copies
    ''' it onto the key labels.
    ''' </summary>
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' This field hides the module's glngIni担当者 inside the class: Load copies the module value in,
    ''' and the rep sign-in changes only this copy.
    ''' </summary>
    Public glngIni担当者 As Long
    Public mcnnMate As OracleConnection
    ''' <summary>
    ''' Inside this class, gobjCommDB means this field, not the module's object of the same name.
    ''' </summary>
    Public gobjCommDB As clsCommDB

    Public txt担当者From As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox
    Public txtレポートFrom As New NnsTextBox.NnsTextBox
    Public lblレポートNote As New Label
    Public CntHP As New CntHP
    Public CntFP As New CntFP

    Public Sub New()
        ClientSize = New Size(790, 560)
        StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets the form's KeyDown see the function keys before the focused text box
        ' does.
        KeyPreview = True
        Controls.Add(CntHP)
        Controls.Add(CntFP)
    End Sub

    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The title comes from header slot 0, so CntHP.mcntHP_NAME must be filled before the form
        ' loads.
        Text = CntHP.mcntHP_NAME(0)
        glngIni担当者 = modGlobal.glngIni担当者
        ' The second argument is the item number in gudt項目Data; item 3 (the date box) starts with
        ' today's date in subBox.
        subBox(txt担当者From, 11)
        subBox(txt得意先From, 10)
        subBox(txt日付From, 3)
        subBox(txtレポートFrom, 14)
        ' The note is placed 5 px right of the report box, using the bounds subBox gave it; if
        ' item 14's flag is not 1, the box keeps its default bounds and is not added.
        lblレポートNote.Location = New Point(txtレポートFrom.Right + 5, txtレポートFrom.Top)
        lblレポートNote.Text = Trim(gudt項目Data(14).mstrNoteContents)
        Controls.Add(lblレポートNote)
        ' Radio groups 1–3 and check groups 1–2 are built; element 0 of each array is not read
        ' here.
        For intG As Integer = 1 To 3
            subGroup(gudtラジオボックス項目Data, intG, True)
        Next
        For intG As Integer = 1 To 2
            subGroup(gudtチェックボックス項目Data, intG, False)
        Next
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Disp_New_Go comes first so its handlers can set Fkey before subFkey_Function copies it
        ' to the labels; ShownGo follows once the keys are enabled.
        RaiseEvent Frmプリント範囲_Disp_New_Go()
        subFkey_Function()
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' X reports Shift+F1 as F13 on some keymaps.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            e.Handled = True
            ' F1–F24 are consecutive Keys values. For example, Shift+F5 gives 4 + 1 + 12 = 17,
            ' while F13 without Shift gives 13 directly; Shift with F13–F24 adds nothing.
            psbFkey(e.KeyCode - Keys.F1 + 1 + If(e.Shift And e.KeyCode <= Keys.F12, 12, 0))
        End If
    End Sub

    ''' <summary>Key intKey (F1–F12 = 1–12, Shift = 13–24) when Fkey allows it; 13 is the rep sign-in.</summary>
    Public Sub psbFkey(ByVal intKey As Integer)
        ' Fkey has 25 elements, so a number above 24 would throw; the keyboard and the labels give
        ' only 1–24.
        If Not Fkey(intKey) Then Exit Sub
        ' Key 13 (Shift+F1) is handled in the form and is not raised to the handlers of
        ' Frmプリント範囲_Out.
        If intKey = 13 Then
            sub担当者()
        Else
            RaiseEvent Frmプリント範囲_Out(intKey)
        End If
    End Sub

    Public Sub subFkey_Function()
        For intI As Integer = 1 To 24
            CntFP.mlblKey(intI).Enabled = Fkey(intI)
        Next
    End Sub

    ''' <summary>A rep code found in TANTO becomes the current rep and level.</summary>
    Private Sub sub担当者()
        ' The prompt reuses the lower name of key 13.
        Dim strCode As String = InputBox(CntFP.mcntFPstrB_NAME(13), Text)
        ' Cancel gives "", which IsNumeric rejects, so the current rep stays unchanged.
        If Not IsNumeric(strCode) Then Exit Sub
        With gobjTanto
            .gintKAISYA = gintIni会社
            ' CLng rounds a decimal entry to even, so "2.5" looks up rep 2.
            .glngTANTO = CLng(strCode)
            If .FncTANTO_Read_Get() Then
                glngIni担当者 = .glngTANTO
                gintIni担当Level = .mintTLEVEL
                ' Header slot 8 shows the code padded to five digits, so 42 becomes "00042".
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            ElseIf gobjCommDB.FncGET_MSG(11, 11) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                CntFP.cntsubFP_Disp(5)
            End If
        End With
    End Sub

    Private Sub subBox(ByVal txt As NnsTextBox.NnsTextBox, ByVal intItem As Integer)
        ' udt is a copy of the structure, so the lambdas below keep the values from Load,
        ' including the memo text.
        Dim udt As 項目Data = gudt項目Data(intItem)
        If udt.mintFlag <> 1 Then Exit Sub
        ' The item with Index 3 gives control number 5.
        Dim intNo As Integer = udt.mintIndex * 2 - 1
        Controls.Add(New Label With {.Text = Trim(udt.mstrName), .Bounds = New Rectangle(udt.mintPosX - 135, udt.mintPosY + 3, 130, 20), .TextAlign = ContentAlignment.TopRight})
        ' Width is 9 px per byte plus 12, so 10 bytes give 102 px; the label sits 135 px left of
        ' the box.
        txt.Bounds = New Rectangle(udt.mintPosX, udt.mintPosY, udt.mintNnsMaxByte * 9 + 12, 22)
        txt.MaxLength = udt.mintNnsMaxByte
        txt.TabIndex = udt.mintIndex
        ' Other items show mlngInitFrom, which is "0" when it is unset.
        txt.Text = If(intItem = 3, Format(Now(), "yyyy/MM/dd"), CStr(udt.mlngInitFrom))
        Controls.Add(txt)
        AddHandler txt.Enter, Sub()
                                  CntFP.mcntFPstrMsg = Trim(udt.mstrMemo1)
                                  CntFP.cntsubFP_Disp(5)
                                  RaiseEvent Frmプリント範囲_Got(intNo)
                              End Sub
        AddHandler txt.Leave, Sub() RaiseEvent Frmプリント範囲_Lost(intNo)
        AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intNo)
        AddHandler txt.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                    If e.KeyCode = Keys.Enter Then
                                        ' SuppressKeyPress stops the Enter from reaching the box.
                                        ' TxtIn is raised while the box still has focus; the focus
                                        ' then moves in TabIndex order, wrapping past the last
                                        ' box.
                                        e.SuppressKeyPress = True
                                        RaiseEvent Frmプリント範囲_TxtIn(intNo)
                                        SelectNextControl(txt, True, True, True, True)
                                    End If
                                End Sub
    End Sub

    ''' <summary>Builds radio (blnRadio) or check group intG from its data when its flag is 1.</summary>
    Private Sub subGroup(ByVal udt() As ボックス項目Data, ByVal intG As Integer, ByVal blnRadio As Boolean)
        ' A missing array skips the group, but an intG beyond the array's bounds would throw.
        If udt Is Nothing OrElse udt(intG).mintFlag <> 1 Then Exit Sub
        Dim gbx As New GroupBox With {.Text = Trim(udt(intG).mstrGbxNm), .Bounds = New Rectangle(udt(intG).mintLocationX, udt(intG).mintLocationY, udt(intG).mintSizeWidth, udt(intG).mintSizeHeight)}
        Controls.Add(gbx)
        For intI As Integer = 1 To 8
            Dim intNo As Integer = intI
            ' Field names are built from the pattern, e.g. box 3 reads mblnchkNm3Flag.
            If fncField(udt(intG), "mblnchkNm{0}Flag", intI) Then
                ' Late binding on Object lets one path set Text, Location, AutoSize and Checked on
                ' either a RadioButton or a CheckBox.
                Dim box As Object
                If blnRadio Then box = New RadioButton Else box = New CheckBox
                box.Text = fncField(udt(intG), "mstrchkNm{0}", intI)
                box.Location = New Point(fncField(udt(intG), "mintchkNm{0}_X", intI), fncField(udt(intG), "mintchkNm{0}_Y", intI))
                box.AutoSize = True
                box.Checked = fncField(udt(intG), "mblnchkNm{0}_Chk", intI)
                gbx.Controls.Add(box)
                ' The handler is attached after Checked is set, so the initial state raises no
                ' event; it passes the box's state after the change.
                box.GetType().GetEvent("CheckedChanged").AddEventHandler(box, New EventHandler(Sub() subGroup変更(udt, intG, intNo, blnRadio, box.Checked)))
            End If
        Next
    End Sub

    Private Function fncField(ByVal udt As ボックス項目Data, ByVal strName As String, ByVal intI As Integer) As Object
        ' A name that no field has makes GetField return Nothing, and GetValue then throws.
        Return GetType(ボックス項目Data).GetField(String.Format(strName, intI)).GetValue(udt)
    End Function

    ''' <summary>Keeps _Chk in step and raises Rbn/Chk changed with the box's number.</summary>
    Private Sub subGroup変更(ByVal udt() As ボックス項目Data, ByVal intG As Integer, ByVal intI As Integer, ByVal blnRadio As Boolean, ByVal blnChk As Boolean)
        Dim objUdt As ValueType = udt(intG)
        GetType(ボックス項目Data).GetField("mblnchkNm" & intI & "_Chk").SetValue(objUdt, blnChk)
        udt(intG) = CType(objUdt, ボックス項目Data)
        ' A radio switch raises CheckedChanged on the box turned off and on the one turned on;
        ' only the one turned on raises an event, while check boxes report both states.
        If blnRadio And Not blnChk Then Exit Sub
        ' Check groups follow the three radio groups, so check group 2 gives 5 and raises Chk2chg.
        Select Case If(blnRadio, intG, intG + 3)
            Case 1
                RaiseEvent Frmプリント範囲_Rbn1Chg(intI)
            Case 2
                RaiseEvent Frmプリント範囲_Rbn2Chg(intI)
            Case 3
                RaiseEvent Frmプリント範囲_Rbn3Chg(intI)
            Case 4
                RaiseEvent Frmプリント範囲_Chk1Chg(intI)
            Case 5
                RaiseEvent Frmプリント範囲_Chk2chg(intI)
        End Select
    End Sub

End Class
