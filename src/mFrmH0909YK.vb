' Runs a small maintenance screen for one accounts-receivable balance record, keyed by staff
' number, customer number and date, through a shared range-entry dialog form (gFrmプリント範囲). Load
' prepares the shared database and helper objects, copies the INI settings into globals, and reads
' or creates the XML screen definition, which it splits into the global item, checkbox, radio and
' header arrays. Shown passes those arrays and the header and function-key setup to the dialog,
' subscribes to its events, shows it modally and closes this form when it returns. The dialog
' events carry the work: leaving control 5 with both keys set looks the record up and sets
' gintSyori_Co to 1 (not found) or 2 (found); F12 and F9 then insert, update or delete it in one
' transaction. Load must run before Shown, and FormClosed writes settings back and releases the
' globals that both steps use.
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client


Public Class mFrmH0909YK

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Windows Forms expects its UI thread to be single-threaded apartment, so the entry point is
    ''' marked STA.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' Application.Run keeps the message loop alive until this form closes; Shown closes it
        ' once the dialog returns, so the program ends with the dialog.
        Application.Run(New mFrmH0909YK)
    End Sub

    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed closes the connection only in
    ''' that case, leaving a connection that was already open to its owner.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path of the screen definition; subXml_画面定義_Read prefixes it with the system or
    ''' application folder, and Shown also hands it to the dialog form.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\H0909YK_売掛残高ﾒﾝﾃﾅﾝｽ.xml"
    ''' <summary>
    ''' Full resolved path of the definition file, used both for reading and for writing a default
    ''' file when none exists.
    ''' </summary>
    Private mstrXml画面定義_File As String     '印刷定義パスデータ.xml File名
    ''' <summary>
    ''' One encoding for reading and writing, so a default file written by subXML_NoFile reads back
    ''' with the same Japanese text.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS") '文字コードを指定


    ''' <summary>
    ''' Replaced by the deserialized file contents, or filled with defaults by subXML_NoFile; every
    ''' later parse reads its comma-separated strings.
    ''' </summary>
    Public mXml画面定義 As New XmlData                      'Xml画面定義
    ''' <summary>
    ''' Serializes XmlData by its public field names, so those names are the element names inside
    ''' the definition file.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData)) 'シリアライズ

    Private mdecRec_Cnt As Decimal = 0                  'レコード肩数設定値
    Private mdecRec_Cnt_M As Decimal = 0                 '帳票出力レコード数上限値
    Private mdecRec_Cnt_T As Decimal = 0                '帳票出力件数
    Private mTxtBox As NnsTextBox.NnsTextBox            'コントロール
    Private mintTag As Integer                          'コントロールを判別する


    ''' <summary>
    ''' Raw command-line argument string, split on commas into gudtCommandData slots 1 to 5 at the
    ''' end of subXml_to_項目Data.
    ''' </summary>
    Private mstrCommand As String                       '引数


    Private mlngDate_S As Long                          '本部割戻集計表で使用する、検索日付をセットする　集計開始日付　入力は締日がベース

    Private mlngDate_E As Long
    Private mintSyori_Type As Integer

    Private mtrnOracle As OracleTransaction
    Private mintSyori As Integer
    ''' <summary>
    ''' Index of the control that last raised Got; lets the Got handler skip repeated focus events
    ''' on the same control.
    ''' </summary>
    Private mintBakGot_e As Integer
    Private mintHANTEI_Type As Integer            '１＝照会のみ　２＝削除マーク削除　３＝完全削除


    ''' <summary>
    ''' Saves the current staff number, staff level and last CSV write path into the shared INI
    ''' object before the common end routine runs, then drops every shared helper so no later step
    ''' reuses them.
    ''' </summary>
    Private Sub mFrmH0909YK_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'ＩＮＩ　更新
        With gobjCommDB
            ' Writes the number zero-padded to five digits, so staff 42 is stored as "00042".
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
            Call .psb共通終了()       '共通クラス 終了処理
            ' Closes the connection only when this form opened it in Load; a connection that was
            ' already open stays open.
            If mblnDBOpen Then
                gobjCommDB.mcnnMate.Close()
            End If
        End With
        ' Load tests gobjCommDB for Nothing after reading the definition, so clearing it here is
        ' what tells Load that the form has already closed.
        gobjCommDB = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSNAME = Nothing
        gobjTANFURI = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' Sets up the shared environment in a fixed order: common start, database, helper wiring,
    ''' system date, INI values, screen definition, then two master lookups that need the company
    ''' number read from the INI.
    ''' </summary>
    Private Sub mFrmH0909YK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion  'バージョン設定
        gstrAPL_PATH = Application.StartupPath 'アプリケーションパス取得
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' If the common start fails, End stops the whole process at once; the Exit Sub after it is
        ' never reached.
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
            Exit Sub

        Else
        End If


        'データベースをオープンする
        If mcnnMate.State = ConnectionState.Closed Then
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
                Exit Sub
            Else
            End If
            ' This form opened the connection, so it takes that connection as the shared one and
            ' records ownership for FormClosed.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True

        Else
            ' A connection was already open, so the common object is pointed at it and this form
            ' will not close it.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' Every helper object and the dialog get the same connection and common object, so the
        ' lookup and the write in the TANFURI helper run on the connection that carries the
        ' transaction.
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjTANFURI.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjTANFURI.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' Reads the system date and time through the common object; the start date and time
        ' globals keep these values.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        ' Each INI string goes through CInt, CLng or CBool, so a non-numeric value in any of these
        ' settings throws here and stops loading.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)
        ' Command returns the whole argument string; with no arguments it is empty and later
        ' yields a single empty command field.
        mstrCommand = Command()                             '引数の取得
        ' May close the form when the definition file cannot be read; the check below then stops
        ' Load before anything uses the released globals.
        Call subXml_画面定義_Read()
        ' A broken definition has closed the form, and FormClosed has released the globals.
        If gobjCommDB Is Nothing Then Exit Sub

        ' Reads one record from the other-name master keyed by company, 999 and 234; its first
        ' value becomes gintParTenpoFlag, which stays 0 when no record is found.
        gintParTenpoFlag = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 234
            If .fncその他名_get() Then
                gintParTenpoFlag = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        ' Clears the system master buffer, reads it for the current company, and copies its
        ' mintHAJIME and mintSIME fields into gint期首 and gint締日.
        With gobjSystm
            Call .subシステム_Clear_All()           'システムマスタクリアー
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            Call .fncシステム_get()                 '処理期間当月取得
        End With
        '当月という単語を変更・・・090205
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME '処理期間期首月取得
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME '                締日取得


    End Sub

    ''' <summary>
    ''' Prepares the dialog form and runs it modally; everything the user does happens inside that
    ''' ShowDialog call, and this form closes as soon as it returns.
    ''' </summary>
    Private Sub mFrmH0909YK_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Without the dialog there is nothing to show; this happens when FormClosed has already
        ' released the globals.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        ' These subscriptions route the dialog's focus, text, option and function-key events to
        ' the handlers at the end of this class.
        AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
        AddHandler gFrmプリント範囲.Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
        AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
        AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
        AddHandler gFrmプリント範囲.Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
        AddHandler gFrmプリント範囲.Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
        AddHandler gFrmプリント範囲.Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
        AddHandler gFrmプリント範囲.Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
        ' Passes the definition file path so the dialog can refer to the same file.
        gFrmプリント範囲.mstr画面定義_File = mstr画面定義_File
        ' Arrays are reference types, so the assignment after each ReDim makes the dialog's field
        ' point at the same array as the global; changes through either name affect the same
        ' elements.
        ReDim gFrmプリント範囲.gudtCommandData(gudtCommandData.Length)    'Commandデータ
        gFrmプリント範囲.gudtCommandData = gudtCommandData

        ReDim gFrmプリント範囲.gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
        gFrmプリント範囲.gudtチェックボックス項目Data = gudtチェックボックス項目Data
        ReDim gFrmプリント範囲.gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
        gFrmプリント範囲.gudtラジオボックス項目Data = gudtラジオボックス項目Data
        ReDim gFrmプリント範囲.gudt項目Data(gudt項目Data.Length)              '項目Data
        gFrmプリント範囲.gudt項目Data = gudt項目Data
        ' The header title is the Memo1 field of definition row 0 (the title row), trimmed on the
        ' right.
        gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)
        ' Header slots 0 to 8 hold title, program id, version and the store, terminal and staff
        ' numbers with their labels; slot 11 is filled only when the definition names a printer.
        gFrmプリント範囲.CntHP.mcntHP_Init()
        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = gHeaderTitle
        gFrmプリント範囲.CntHP.mcntHP_NAME(1) = gstrPGMID
        gFrmプリント範囲.CntHP.mcntHP_NAME(2) = gstrVER
        gFrmプリント範囲.CntHP.mcntHP_NAME(3) = "店舗番号:"
        gFrmプリント範囲.CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        gFrmプリント範囲.CntHP.mcntHP_NAME(5) = "端末番号:"
        gFrmプリント範囲.CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        gFrmプリント範囲.CntHP.mcntHP_NAME(7) = "担当者:"
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

        If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
            gFrmプリント範囲.CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
        End If
        gFrmプリント範囲.CntHP.mcntHP_Disp()

        ' Slot numbers are function-key positions; slot 13 is labelled F1 担当者 and slot 17 F5 設定,
        ' so they use their own positions rather than 1 and 5.
        gFrmプリント範囲.CntFP.mcntFP_Init()            '画面下部のファンクションキー表示
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(0) = True
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(1) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(1) = "F1"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(1) = "終了"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(1) = Color.LightCoral
        gFrmプリント範囲.CntFP.mcntFPcolFColor(1) = Color.Black
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(3) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(3) = "F3"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(3) = "中止"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(3) = Color.LightPink
        gFrmプリント範囲.CntFP.mcntFPcolFColor(3) = Color.Red
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(9) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(9) = "F9"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(9) = "削除"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
        gFrmプリント範囲.CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(12) = True
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(12) = "F12"
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(12) = "実行"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(12) = Color.White
        gFrmプリント範囲.CntFP.mcntFPcolFColor(12) = Color.Black
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(13) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(13) = "F1 "
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(13) = "担当者"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(13) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(13) = Color.Black
        gFrmプリント範囲.CntFP.mcntFPintF_FUNC(17) = False
        gFrmプリント範囲.CntFP.mcntFPstrL_NAME(17) = "F5 "
        gFrmプリント範囲.CntFP.mcntFPstrB_NAME(17) = "設定"
        gFrmプリント範囲.CntFP.mcntFPcolBColor(17) = Color.LightGray
        gFrmプリント範囲.CntFP.mcntFPcolFColor(17) = Color.Black

        Dim intI As Integer
        ' Copies the 24 enabled flags into the dialog's key array before the first display.
        For intI = 1 To 24                          'ファンクションキーコントロール配列設定
            gFrmプリント範囲.Fkey(intI) = gFrmプリント範囲.CntFP.mcntFPintF_FUNC(intI)
        Next
        gFrmプリント範囲.CntFP.cntsubFP_Disp(1)

        ' Overrides the flags copied above: exit, cancel, staff and settings are on, while delete
        ' (F9) and execute (F12) stay off until a lookup succeeds.
        gFrmプリント範囲.mblnChk_Cancel = False
        gFrmプリント範囲.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        gFrmプリント範囲.Fkey(1) = True
        gFrmプリント範囲.Fkey(3) = True
        gFrmプリント範囲.Fkey(9) = False
        gFrmプリント範囲.Fkey(12) = False
        gFrmプリント範囲.Fkey(13) = True
        gFrmプリント範囲.Fkey(17) = True

        ' Applies the Fkey array to the function-key buttons; changes to Fkey take effect only
        ' through this call, which is why every handler that changes keys calls it afterward.
        gFrmプリント範囲.subFkey_Function()

        ' The balance text box shows thousands separators; the write converts this text back with
        ' CDec.
        gFrmプリント範囲.txtレポートFrom.NnsFormat = "#,##0"
        gFrmプリント範囲.lblレポートNote.Width = 180
        gFrmプリント範囲.lblレポートNote.TextAlign = ContentAlignment.BottomRight


        ' Must run after the radio arrays are handed to the dialog, because it sets the checked
        ' state on the dialog's copy of radio group 2.
        Call subCommand_処理()

        ' Blocks until the dialog closes; the dialog's events run the lookups and writes while it
        ' is open.
        gFrmプリント範囲.ShowDialog()
        Me.Enabled = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Picks the checked option of radio group 2 from the first command-line field, and only when
    ''' that group's Flag is 1. Items 1 to 6 match the numbers 1 to 6; an absent, non-numeric, zero
    ''' or out-of-range value selects item 6. Example: argument "3" checks item 3, "abc" or "9"
    ''' checks item 6.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲.gudtラジオボックス項目Data(2)
            If .mintFlag = 1 Then
                ' VB treats Nothing as an empty string in this comparison, so no argument at all
                ' (a single empty field) also takes this branch.
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrCommand) = False Then
                    .mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrCommand) = Nothing Then
                    .mblnchkNm6_Chk = True
                Else
                    ' Numbers above 6 fall into Case Else and also select item 6.
                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 1
                            .mblnchkNm1_Chk = True
                        Case 2
                            .mblnchkNm2_Chk = True
                        Case 3
                            .mblnchkNm3_Chk = True
                        Case 4
                            .mblnchkNm4_Chk = True
                        Case 5
                            .mblnchkNm5_Chk = True
                        Case 6
                            .mblnchkNm6_Chk = True
                        Case Else
                            .mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Finds the definition file and fills mXml画面定義 from it or from built-in defaults, then
    ''' converts it into the global arrays. If deserializing or converting fails, it shows message
    ''' 90 and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        Dim objStreamReader As System.IO.StreamReader

        With gobjCommDB
            '―――――――――――――――――――――――――――――――――――――――
            'システムインストル対応
            If .gintSYS_TYPE = 1 Then '１＝正規
                ' With system type 1 the system folder is tried first; if the file is not there,
                ' the application folder is used, so a default file is then written under the
                ' application folder.
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If Not System.IO.File.Exists(mstrXml画面定義_File) Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
            '―――――――――――――――――――――――――――――――――――――――
        End With

        'ファイルが存在していたら
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            '印刷定義ファイル(Xml)読み込み
            objStreamReader = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' One Try covers both deserializing and converting, so a row with too few fields or a
            ' non-numeric field also reaches the catch below.
            Try
                '逆シリアル化してインスタンスの作成
                mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)
                objStreamReader.Close()

                '印刷定義データのデシリアライズ処理
                Call subXml_to_項目Data()

            Catch ex As Exception
                ' Message 90 is shown only if it can be fetched; the form closes either way.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objStreamReader.Close()
                ' Mono closes no disabled form.
                Me.Enabled = True
                Me.Close()
            End Try

        Else

            ' Writes the defaults to disk first, so the next start reads the same definition from
            ' the file.
            Call subXML_NoFile()                '強制的に画面定義ファイルを生成する
            '印刷定義データのデシリアライズ処理
            Call subXml_to_項目Data()

        End If

    End Sub

    ''' <summary>
    ''' Builds the default definition: each item row is "Dummy" followed by the fields named in the
    ''' Xml名称 row (Name, Flag, Key, PosX, PosY, Index, TabStop, Home, Order, Note, NoteContents,
    ''' ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1, Memo2), split on commas by
    ''' position. It then overwrites the file at mstrXml画面定義_File.
    ''' </summary>
    Private Sub subXML_NoFile()

        '画面定義ファイル(Xml)書き込み
        '                                項目名                                  ,サイズ, FLG,KEY,PX  ,PY  ,インデックス,TAB,HOME,KEY順,補足,補足             ,ToTxtFLG,初期(0)F,   初期(0)T ,NnsMaxByte,Flg  ,Memo1                                          ,Meno2             ,
        '                        入力情報数　　                                  ,   9,    3,  3,   4,   4,     4,       4,   4,    5,   4,   20,                    , 9,             ,             ,         10,    8, 

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' Field 17 of this title row, trimmed on the right, becomes the dialog header title in
        ' Shown.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売掛残高ﾒﾝﾃﾅﾝｽ                                      ,                  ,"

        ' Parsed by position: Name "店舗コード*:", Flag 0, Key 3, PosX 270, PosY 100, Home 3, Order 1,
        ' InitFrom 0, InitTo 99999, NnsMaxByte 5, CopyFlag 1.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0000,003,0270,0100,0000,0000,0003,00001,0000,店舗                  ,000000000,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,対象年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        ' The date, customer, staff and balance rows are the ones with Flag 1; their Index values
        ' are 3, 2, 1 and 4.
        mXml画面定義.Xml日付 = "Dummy,処理日付*:     ,0001,001,0270,0200,0003,0001,0900,00000,0000,                      ,000000000,0000000000000,0000099999999,0000000010,00000000,メンテナンス日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0200,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0200,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0270,0150,0000,0000,0008,00001,0000,仕入先                ,000000000,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0300,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0350,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0001,012,0270,0150,0002,0001,0022,00001,0000,得意先　              ,000000000,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0001,011,0270,0100,0001,0001,0014,00001,0000,担当者　　            ,000000000,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　累積構成比(Ａランク)　　　　　累積構成比(Ｂランク)    ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,売掛残高:  ,0001,015,0270,0250,0004,0001,0999,00001,0000,                      ,000000000,0000000000000,0000099999999,0000000009,00000001,売掛残高を設定してください。　０－９９９９９９９９９　　    ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' InitFrom is blank and InitTo is letters, so this row (index 16) is kept as strings; CLng
        ' would fail on either value.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0340,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  登録日付*: ,0000,001,0220,0400,0000,0000,0900,00001,0001,この日付以前が対象    ,000000000,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Checkbox rows: Flag, group name, X, Y, width, height, then eight groups of item flag, X,
        ' Y and caption. An item flag of 2 marks the item as initially checked.
        mXml画面定義.Xmlチェック1 = "Dummy,0,表示タイプ　,220,520,590,055,1,152,020,商品毎に表示,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' In this group items 1 to 3 have flag 1 and none has 2, so no option starts checked.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,削除タイプ　,220,525,700,060,1,150,024,通常削除,1,300,024,完全削除,1,450,024,削除済みを完全削除,0,040,105,仕入額  ,0,040,330,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' This group's own Flag (field 1) is 0, so subCommand_処理 leaves it alone unless a
        ' definition file sets it to 1.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,削除判定条件,220,460,700,060,1,152,024,店舗単位,1,300,024,店舗範囲合計,0,450,024,店舗範囲合計,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        ' Each header row needs at least 31 fields because sub帳票ヘッダー項目定義変換処理 reads indexes 1 to
        ' 30; these rows supply empty strings.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""
        ' Passing False overwrites any existing file rather than appending to it.
        Dim objStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        '文字コードを指定する
        'シリアル化し、XMLファイルに保存
        serializer.Serialize(objStreamWriter, mXml画面定義)
        objStreamWriter.Close()

    End Sub


    ''' <summary>
    ''' Converts every definition string into its fixed global slot: items 0 to 23, checkbox groups
    ''' 1 and 2, radio groups 1 to 3, header rows 1 to 4. It then stores the printer name and splits
    ''' the command line. A row with too few fields throws out of here to the catch in
    ''' subXml_画面定義_Read.
    ''' </summary>
    Private Sub subXml_to_項目Data()


        Dim strCu() As String

        gudt項目Data(0).mintHome = 14

        ' Each slot is fixed by the row's position in this sequence; the dialog refers to items by
        ' these indexes, so moving a row changes which control it configures.
        strCu = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strCu, 0)

        strCu = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strCu, 1)

        strCu = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strCu, 2)

        strCu = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strCu, 3)

        strCu = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strCu, 4)

        strCu = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strCu, 5)

        strCu = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strCu, 6)

        strCu = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strCu, 7)

        strCu = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strCu, 8)

        strCu = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strCu, 9)
        strCu = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strCu, 10)

        strCu = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strCu, 11)
        strCu = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strCu, 12)

        strCu = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strCu, 13)

        strCu = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strCu, 14)

        strCu = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strCu, 15)

        strCu = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strCu, 16)

        strCu = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strCu, 17)

        strCu = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strCu, 18)

        strCu = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strCu, 19)

        strCu = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strCu, 20)
        strCu = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strCu, 21)
        strCu = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strCu, 22)
        strCu = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strCu, 23)


        ' Checkbox rows need at least 39 fields, because indexes 1 to 38 are read.
        strCu = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strCu, 1)

        strCu = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strCu, 2)
        strCu = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strCu, 1)

        strCu = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strCu, 2)
        strCu = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strCu, 3)

        strCu = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strCu, 1)

        strCu = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strCu, 2)

        strCu = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strCu, 3)

        strCu = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strCu, 4)

        ' The printer name is also kept in a global; Shown shows it in header slot 11 only when it
        ' is not blank.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Runs last, so gudtCommandData is filled before Shown passes it to the dialog and
        ' subCommand_処理 reads field 1.
        strCu = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strCu)

    End Sub
    ''' <summary>
    ''' Copies one checkbox group from its split row into gudtチェックボックス項目Data(intI). Each of the
    ''' eight items is independent, so any number of items can start checked.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))                               'Flag         intI,
            .mstrGbxNm = strData(2)                         'gbxName()     strName
            .mintLocationX = CInt(strData(3))                               'LocationX    intI,
            .mintLocationY = CInt(strData(4))                               'LocationY    intI,
            .mintSizeWidth = CInt(strData(5))                               'SizeWidth    intI,
            .mintSizeHeight = CInt(strData(6))                               'SizeHeight   intI,
            ' CBool on a numeric string is True for any non-zero value, so both 1 and 2 enable the
            ' item, and 0 disables it.
            .mblnchkNm1Flag = CBool(strData(7))                               'QryNM1Key     intI,
            .mintchkNm1_X = CInt(strData(8))                               'gbxNM1X      intI,
            .mintchkNm1_Y = CInt(strData(9))                               'gbxNM1Y      intI,
            .mstrchkNm1 = Trim(strData(10))   'gbxNM1
            .mblnchkNm2Flag = CBool(strData(11))                               'QryNM1Key     intI,
            .mintchkNm2_X = CInt(strData(12))                               'gbxNM1X      intI,
            .mintchkNm2_Y = CInt(strData(13))                               'gbxNM1Y      intI,
            .mstrchkNm2 = Trim(strData(14))   'gbxNM1
            .mblnchkNm3Flag = CBool(strData(15))                               'QryNM1Key     intI,
            .mintchkNm3_X = CInt(strData(16))                               'gbxNM1X      intI,
            .mintchkNm3_Y = CInt(strData(17))                               'gbxNM1Y      intI,
            .mstrchkNm3 = Trim(strData(18))   'gbxNM1
            .mblnchkNm4Flag = CBool(strData(19))                               'QryNM1Key     intI,
            .mintchkNm4_X = CInt(strData(20))                               'gbxNM1X      intI,
            .mintchkNm4_Y = CInt(strData(21))                               'gbxNM1Y      intI,
            .mstrchkNm4 = Trim(strData(22))   'gbxNM1
            .mblnchkNm5Flag = CBool(strData(23))                               'QryNM1Key     intI,
            .mintchkNm5_X = CInt(strData(24))                               'gbxNM1X      intI,
            .mintchkNm5_Y = CInt(strData(25))                               'gbxNM1Y      intI,
            .mstrchkNm5 = Trim(strData(26))   'gbxNM1
            .mblnchkNm6Flag = CBool(strData(27))                               'QryNM1Key     intI,
            .mintchkNm6_X = CInt(strData(28))                               'gbxNM1X      intI,
            .mintchkNm6_Y = CInt(strData(29))                               'gbxNM1Y      intI,
            .mstrchkNm6 = Trim(strData(30))   'gbxNM1
            .mblnchkNm7Flag = CBool(strData(31))                               'QryNM1Key     intI,
            .mintchkNm7_X = CInt(strData(32))                               'gbxNM1X      intI,
            .mintchkNm7_Y = CInt(strData(33))                               'gbxNM1Y      intI,
            .mstrchkNm7 = Trim(strData(34))   'gbxNM1
            .mblnchkNm8Flag = CBool(strData(35))                               'QryNM1Key     intI,
            .mintchkNm8_X = CInt(strData(36))                               'gbxNM1X      intI,
            .mintchkNm8_Y = CInt(strData(37))                               'gbxNM1Y      intI,
            .mstrchkNm8 = Trim(strData(38))   'gbxNM1

            ' A flag of 2 means enabled and also pre-checked.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If
            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If
            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If
            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If
            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If
            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If
            If CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            End If
            If CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With


    End Sub


    ''' <summary>
    ''' Same field layout as the checkbox converter, but it fills gudtラジオボックス項目Data(intI) and
    ''' pre-checks at most one item.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))                               'Flag         intI,
            .mstrGbxNm = strData(2)                         'gbxName()     strName
            .mintLocationX = CInt(strData(3))                               'LocationX    intI,
            .mintLocationY = CInt(strData(4))                               'LocationY    intI,
            .mintSizeWidth = CInt(strData(5))                               'SizeWidth    intI,
            .mintSizeHeight = CInt(strData(6))                               'SizeHeight   intI,
            .mblnchkNm1Flag = CBool(strData(7))                               'QryNM1Key     intI,
            .mintchkNm1_X = CInt(strData(8))                               'gbxNM1X      intI,
            .mintchkNm1_Y = CInt(strData(9))                               'gbxNM1Y      intI,
            .mstrchkNm1 = Trim(strData(10))   'gbxNM1
            .mblnchkNm2Flag = CBool(strData(11))                               'QryNM1Key     intI,
            .mintchkNm2_X = CInt(strData(12))                               'gbxNM1X      intI,
            .mintchkNm2_Y = CInt(strData(13))                               'gbxNM1Y      intI,
            .mstrchkNm2 = Trim(strData(14))   'gbxNM1
            .mblnchkNm3Flag = CBool(strData(15))                               'QryNM1Key     intI,
            .mintchkNm3_X = CInt(strData(16))                               'gbxNM1X      intI,
            .mintchkNm3_Y = CInt(strData(17))                               'gbxNM1Y      intI,
            .mstrchkNm3 = Trim(strData(18))   'gbxNM1
            .mblnchkNm4Flag = CBool(strData(19))                               'QryNM1Key     intI,
            .mintchkNm4_X = CInt(strData(20))                               'gbxNM1X      intI,
            .mintchkNm4_Y = CInt(strData(21))                               'gbxNM1Y      intI,
            .mstrchkNm4 = Trim(strData(22))   'gbxNM1
            .mblnchkNm5Flag = CBool(strData(23))                               'QryNM1Key     intI,
            .mintchkNm5_X = CInt(strData(24))                               'gbxNM1X      intI,
            .mintchkNm5_Y = CInt(strData(25))                               'gbxNM1Y      intI,
            .mstrchkNm5 = Trim(strData(26))   'gbxNM1
            .mblnchkNm6Flag = CBool(strData(27))                               'QryNM1Key     intI,
            .mintchkNm6_X = CInt(strData(28))                               'gbxNM1X      intI,
            .mintchkNm6_Y = CInt(strData(29))                               'gbxNM1Y      intI,
            .mstrchkNm6 = Trim(strData(30))   'gbxNM1
            .mblnchkNm7Flag = CBool(strData(31))                               'QryNM1Key     intI,
            .mintchkNm7_X = CInt(strData(32))                               'gbxNM1X      intI,
            .mintchkNm7_Y = CInt(strData(33))                               'gbxNM1Y      intI,
            .mstrchkNm7 = Trim(strData(34))   'gbxNM1
            .mblnchkNm8Flag = CBool(strData(35))                               'QryNM1Key     intI,
            .mintchkNm8_X = CInt(strData(36))                               'gbxNM1X      intI,
            .mintchkNm8_Y = CInt(strData(37))                               'gbxNM1Y      intI,
            .mstrchkNm8 = Trim(strData(38))   'gbxNM1

            ' The ElseIf chain checks only the first item whose flag is 2, so a row that marks
            ' items 2 and 5 checks item 2.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With


    End Sub

    ''' <summary>
    ''' Copies one item row into gudt項目Data(intI) by field position; fields 1 to 18 must exist, and
    ''' the numeric fields must convert or this throws.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            ' Name, NoteContents and the two memo fields are stored untrimmed, with the padding
            ' spaces from the row.
            .mstrName = strData(1)                          'Name          strName
            .mintFlag = CInt(strData(2))                               'Flag          intI
            .mintKey = CInt(strData(3))                               'Key           intI
            .mintPosX = CInt(strData(4))                               'PosX          intI
            .mintPosY = CInt(strData(5))                               'PosY          intI
            .mintIndex = CInt(strData(6))                               'Index         intI
            .mintTabStop = CInt(strData(7))                               'TabStop       intI
            .mintHome = CInt(strData(8))                               'Home          intI
            .mintOrder = CInt(strData(9))                               'Order         intI
            .mintNoteFlag = CInt(strData(10))                              'NoteFlag      intI
            .mstrNoteContents = strData(11)                        'NoteContents  strContents
            ' ToTxtFlag is read only for Flag 1 items; the 年月 row has Flag 0, so its ToTxtFlag of
            ' 1 is stored as 0.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))                    'ToTxtFlag     intI
            Else
                .mintToTxtFlag = 0
            End If
            ' Only item 16 keeps string bounds, so its text range can hold blanks or letters.
            If intI = 16 Then
                .mstrInitFrom = strData(13)                         'InitFrom      sgnI
                .mstrInitTo = Trim(strData(14))                    'InitTo        sgnI
            Else
                ' Numeric bounds drop leading zeros: "0000000099999" becomes 99999.
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            .mintNnsMaxByte = CInt(strData(15))                               'NnsMaxByte    intI
            .mintCopyFlag = CInt(strData(16))                               'CopyFlag      intI

            .mstrMemo1 = strData(17)                        'Memo1         strContents
            .mstrMemo2 = strData(18)                        'Memo2         strContents

        End With

    End Sub

    ''' <summary>
    ''' Stores up to the first five comma-separated arguments in gudtCommandData slots 1 to 5; extra
    ''' fields are ignored and missing ones leave their slots unchanged.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim i As Integer
        ' Split always returns at least one element, so an empty command line still sets slot 1 to
        ' an empty string.
        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Copies fields 1 to 30 of a header row into the thirty header names of
    ''' gudt帳票ヘッダー項目Data(intI), with no trimming or conversion.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)       'gbxName()     strName
            .mstrHeaderNm2 = strData(2)      'gbxName()     strName
            .mstrHeaderNm3 = strData(3)     'gbxName()     strName
            .mstrHeaderNm4 = strData(4)       'gbxName()     strName
            .mstrHeaderNm5 = strData(5)       'gbxName()     strName
            .mstrHeaderNm6 = strData(6)    'gbxName()     strName
            .mstrHeaderNm7 = strData(7)       'gbxName()     strName
            .mstrHeaderNm8 = strData(8)       'gbxName()     strName
            .mstrHeaderNm9 = strData(9)       'gbxName()     strName
            .mstrHeaderNm10 = strData(10)       'gbxName()     strName
            .mstrHeaderNm11 = strData(11)     'gbxName()     strName
            .mstrHeaderNm12 = strData(12)     'gbxName()     strName
            .mstrHeaderNm13 = strData(13)     'gbxName()     strName
            .mstrHeaderNm14 = strData(14)     'gbxName()     strName
            .mstrHeaderNm15 = strData(15)     'gbxName()     strName
            .mstrHeaderNm16 = strData(16)     'gbxName()     strName
            .mstrHeaderNm17 = strData(17)     'gbxName()     strName
            .mstrHeaderNm18 = strData(18)     'gbxName()     strName
            .mstrHeaderNm19 = strData(19)     'gbxName()     strName
            .mstrHeaderNm20 = strData(20)     'gbxName()     strName
            .mstrHeaderNm21 = strData(21)     'gbxName()     strName
            .mstrHeaderNm22 = strData(22)     'gbxName()     strName
            .mstrHeaderNm23 = strData(23)     'gbxName()     strName
            .mstrHeaderNm24 = strData(24)     'gbxName()     strName
            .mstrHeaderNm25 = strData(25)     'gbxName()     strName
            .mstrHeaderNm26 = strData(26)     'gbxName()     strName
            .mstrHeaderNm27 = strData(27)     'gbxName()     strName
            .mstrHeaderNm28 = strData(28)     'gbxName()     strName
            .mstrHeaderNm29 = strData(29)     'gbxName()     strName
            .mstrHeaderNm30 = strData(30)     'gbxName()     strName
        End With

    End Sub


    ''' <summary>
    ''' Looks up the balance record for the entered staff, customer and date. A found record shows
    ''' its amount and sets update mode (2); otherwise the amount shows 0 and insert mode (1) is
    ''' set. It then enables the matching keys and locks the three key fields so the key cannot
    ''' change before the write.
    ''' </summary>
    Private Sub SubZanDaka_Get()

        gintSyori_Co = 0 '０以外
        With gobjTANFURI
            .gintKAISYA = gintIni会社
            .glngTANTO = CLng(gFrmプリント範囲.txt担当者From.Text)
            .glngKYAKU = CLng(gFrmプリント範囲.txt得意先From.Text)
            ' The date box holds yyyy/MM/dd text; removing the slashes gives an eight-digit
            ' yyyyMMdd integer.
            .gintSDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
            Call .SubTANFURI_配列_ReDim(0)
            ' The read fills slot 0 of the helper's arrays, so the shown amount comes from
            ' mdecFKIN(0).
            If .FncTANFURI_Read_Get() Then
                gintSyori_Co = 2
                gFrmプリント範囲.txtレポートFrom.Text = Format(.mdecFKIN(0), "#,##0")
            Else
                gintSyori_Co = 1
                gFrmプリント範囲.txtレポートFrom.Text = "0"
            End If
        End With

        With gFrmプリント範囲

            ' Insert mode enables only F12; update mode also enables F9 for delete.
            If gintSyori_Co = 1 Then
                .Fkey(12) = True
                .subFkey_Function()
            Else
                .Fkey(9) = True
                .Fkey(12) = True
                .subFkey_Function()
            End If
            .txt担当者From.Enabled = False
            .txt得意先From.Enabled = False
            .txt日付From.Enabled = False
        End With

    End Sub


    ''' <summary>
    ''' Asks for confirmation and then, in one transaction, inserts, updates or deletes the record
    ''' according to gintSyori_Co (1, 2 or 3). It returns the helper's result, or True when the user
    ''' answers No. After a Yes it always clears the fields and returns to staff entry, whether the
    ''' write succeeded or not.
    ''' </summary>
    Private Function FncTANFURI_Write_Main() As Boolean
        ' Starts as True, so a No answer counts as success and the callers show no error message.
        FncTANFURI_Write_Main = True

        Dim dlgRtn As System.Windows.Forms.DialogResult
        Dim strMsg_1 As String = "", strMsg_2 As String = "処理を実行すると元に戻せません。", strMsg_3 As String = "売掛残高設定を実行してもよろしいですか？"


        ' Any mode other than 1 to 3 leaves the prefix empty and matches no write below.
        Select Case gintSyori_Co
            Case 1
                strMsg_1 = "（新規登録）"
            Case 2
                strMsg_1 = "（変更登録）"
            Case 3
                strMsg_1 = "（削除処理）"
        End Select

        ' The second button (No) is the default, so pressing Enter does not run the write.
        dlgRtn = MessageBox.Show(strMsg_1 & strMsg_2 & vbNewLine & vbNewLine & strMsg_3, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        If dlgRtn = System.Windows.Forms.DialogResult.Yes Then


            '実行YESでスタート
            With gobjTANFURI
                ' The transaction starts on the shared connection and is stored in the helper,
                ' which the insert, update and delete calls use.
                .mtrnOracle = mcnnMate.BeginTransaction()

                Call .SubTANFURI_配列_ReDim(0)
                .gintKAISYA = gintIni会社
                .glngTANTO = CLng(gFrmプリント範囲.txt担当者From.Text)
                .glngKYAKU = CLng(gFrmプリント範囲.txt得意先From.Text)
                .gintSDate = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                ' CDec accepts the thousands separators the box displays, so "1,234" is stored as
                ' 1234.
                .mdecFKIN(0) = CDec(gFrmプリント範囲.txtレポートFrom.Text)
                .mdecFSORI(0) = 0
                ' All three date fields and the time get the current moment; each Format result
                ' goes into a field filled elsewhere by the helper.
                .mintSETDATE(0) = Format(Now(), "yyyyMMdd")
                .mintHENDATE(0) = Format(Now(), "yyyyMMdd")
                .mintKOSDATE(0) = Format(Now(), "yyyyMMdd")
                .mintKOSTIME(0) = Format(Now(), "HHmmss")

                .mintTNMTNO(0) = gintIni端末
                .mstrPGMID(0) = gstrPGMID
                Select Case gintSyori_Co
                    Case 1
                        FncTANFURI_Write_Main = .FncTANFURI_Insert_Item()
                    Case 2
                        FncTANFURI_Write_Main = .FncTANFURI_UpDate_Item()
                    Case 3
                        FncTANFURI_Write_Main = .FncTANFURI_Delete_Item()
                End Select


                ' Only a successful write is committed and logged.
                If FncTANFURI_Write_Main Then
                    .mtrnOracle.Commit()
                    With gobjCommDB
                        ' The log line formats the eight-digit date with slashes and the balance
                        ' with thousands separators.
                        .psbログ出力(gstrPGMID & " ,売掛残高メンテナンス " & strMsg_1 & " ,担当者 : " & Format(gobjTANFURI.glngTANTO, "#0") & " ,得意先 : " & Format(gobjTANFURI.glngKYAKU, "#0") & " ,日付 : " & Format(gobjTANFURI.gintSDate, "0000/00/00") & " ,残高 : " & Format(gobjTANFURI.mdecFKIN(0), "#,##0") & " ,登録しました。")
                    End With
                End If

            End With

            '初期化処理
            With gFrmプリント範囲
                ' Returns the dialog to its start state: keys zero, today's date, amount zero, F9
                ' and F12 off, fields editable, focus on staff.
                .txt担当者From.Text = "0"
                .txt得意先From.Text = "0"
                .txt日付From.Text = Format(Now(), "yyyy/MM/dd")
                .txtレポートFrom.Text = "0"
                .Fkey(9) = False
                .Fkey(12) = False
                .subFkey_Function()
                .txt担当者From.Enabled = True
                .txt得意先From.Enabled = True
                .txt日付From.Enabled = True
                .txt担当者From.Focus()
                .txt担当者From.SelectAll()
            End With


        End If

    End Function

    ''' <summary>
    ''' Raised by the dialog on text input; this screen takes no action.
    ''' </summary>
    Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

    ''' <summary>
    ''' Puts the cursor in the staff field with its text selected when the dialog first appears.
    ''' </summary>
    Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲
            .txt担当者From.Focus()
            .txt担当者From.SelectAll()
        End With

    End Sub
    ''' <summary>
    ''' Sets delete and execute off again when the dialog starts a new display; other handlers call
    ''' subFkey_Function themselves after changing keys.
    ''' </summary>
    Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            .Fkey(9) = False
            .Fkey(12) = False
        End With
    End Sub

    ''' <summary>
    ''' Raised on text change; this screen takes no action.
    ''' </summary>
    Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub

    ''' <summary>
    ''' The lookup runs when control 5 loses focus with both customer and staff above zero, unless
    ''' the dialog has set mblnChk_Cancel.
    ''' </summary>
    Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲

            ' The dialog sets mblnChk_Cancel to skip one focus-loss check; it is cleared below in
            ' every case, so it affects only this one event.
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case 5
                        ' CLng needs numeric text in both boxes; zero in either box skips the
                        ' lookup.
                        If CLng(.txt得意先From.Text) > 0 And CLng(.txt担当者From.Text) > 0 Then
                            Call SubZanDaka_Get()
                        End If

                End Select
            End If
            .mblnChk_Cancel = False
        End With

    End Sub
    ''' <summary>
    ''' The option and checkbox change events for this screen take no action for any item.
    ''' </summary>
    Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub
    ''' <summary>
    ''' Reacts only when focus moves to a different control than last time; entering control 13
    ''' clears the function-bar message.
    ''' </summary>
    Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If mintBakGot_e <> e Then
            mintBakGot_e = e
            With gFrmプリント範囲

                Select Case e
                    Case 5
                    Case 13
                        '固定文字の表示
                        .CntFP.mcntFPstrMsg = ""
                        .CntFP.cntsubFP_Disp(5)
                End Select

            End With
        End If

    End Sub
    ''' <summary>
    ''' Handles function keys from the dialog; e is the key slot used in Shown (17 for the F5
    ''' settings key). Each key first clears the progress bar and the message line.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim frm画面設定 As FrmH0909YK_設定

        With gFrmプリント範囲
            '変数クリアー

            '作業者　クリア
            .CntFP.mcntFPintPbar(0) = 0
            ' Resets both progress-bar values to zero before any key handling.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            '固定文字の表示
            .CntFP.mcntFPstrMsg = ""
            ' Clears the message line so a message from an earlier key does not remain.
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                ' Opens the settings form modally, then redraws the function bar.
                Case 17
                    'F5:設定
                    frm画面設定 = New FrmH0909YK_設定
                    frm画面設定.ShowDialog()
                    frm画面設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                ' Takes the staff number back from the dialog so FormClosed saves it, then closes
                ' the dialog and this form.
                Case 1
                    '終了処理へ
                    glngIni担当者 = .glngIni担当者

                    .Close()
                    Me.Close()

                ' Cancel unlocks the key fields and turns delete and execute off, but leaves the
                ' entered values as they are.
                Case 3
                    '中止
                    .Fkey(9) = False
                    .Fkey(12) = False
                    .subFkey_Function()
                    .txt担当者From.Enabled = True
                    .txt得意先From.Enabled = True
                    .txt日付From.Enabled = True
                    .txt担当者From.Focus()
                    .txt担当者From.SelectAll()
                Case 9

                    ' Delete mode is set just before writing and put back to update (2) after it,
                    ' so F12 after a No updates. F9 is enabled only after a lookup found a record.
                    gintSyori_Co = 3

                    ' A failed write shows message 20 on the function bar when that message can be
                    ' fetched.
                    If FncTANFURI_Write_Main() = False Then
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    End If
                    gintSyori_Co = 2
                ' Writes in the mode set by the last lookup (1 insert, 2 update); on failure it
                ' shows message 20 as for F9.
                Case 12

                    If FncTANFURI_Write_Main() = False Then
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    End If
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Returns False and shows message 17 when the dialog reports an input error through
    ''' mblnERR_On; otherwise returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        '前提機能設定などのエラーチェック
        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With

    End Function

    ''' <summary>
    ''' Each field becomes one XML element named after it and holds one comma-separated definition
    ''' row. If a file lacks an element, its field stays Nothing, Split gives a single empty field,
    ''' and the converter then fails on index 1, so renaming a field breaks files already written.
    ''' </summary>
    Public Structure XmlData
        'Xml定義    Dummy,フォームロード,Flag,コントロール配列ID,0,0,インデックス,TabStop,Home_End,補足,補足TEXT   ,Key,InitFrom,     InitTo       ,NnsMaxByte,Flg  ,Dummy
        '             10,            10,   4,                  4,4,4,       4,        4,       4,   4,  10,          40,   8,      13,            13,        10,   8,   20	,40
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String

    End Structure

End Class
