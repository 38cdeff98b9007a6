Imports Oracle.DataAccess.Client

''' <summary>
''' The program's globals: the shared objects, the ini values and the screen definition arrays.
''' </summary>
Public Module modGlobal

    ''' <summary>
    ''' These shared objects are created when the module is first used and serve every form of the
    ''' program.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjSNAME As New clsSNAME
    Public gobjTANFURI As New clsTANFURI
    Public gobjKmf As New clsKmf
    ''' <summary>
    ''' The settings form reads mstr画面定義_File from this instance.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>
    ''' This connection is created unopened; clsCommDB.pfcDBOpen opens its own connection in its own
    ''' field.
    ''' </summary>
    Public mcnnMate As New OracleConnection

    ''' <summary>
    ''' There is one typed variable for each field of clsCommDB.初期設定Data, in the same order.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' The form's field of the same name hides this one inside the form, so the rep sign-in changes
    ''' the form's copy; it does set gintIni担当Level here.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer

    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gintParTenpoFlag As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    Public gintSyori_Co As Integer
    Public gstrPGMID As String = "H0909YK"
    Public gcolBＣＳＶ As Color = Color.PaleGreen
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>
    ''' The dialog reads items 3, 10, 11 and 14 of the first array, radio groups 1–3 and check
    ''' groups 1–2.
    ''' </summary>
    Public gudt項目Data(23) As 項目Data
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData

    ''' <summary>
    ''' An item is shown only when mintFlag is 1. mintIndex n becomes TabIndex n and event number
    ''' 2n-1, mintNnsMaxByte sets MaxLength and width, and mstrMemo1 goes to the message line on
    ''' entry.
    ''' </summary>
    Public Structure 項目Data
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>A check or radio group: the group box and its boxes 1 to 8.</summary>
    Public Structure ボックス項目Data
        ''' <summary>
        ''' A group is built only when mintFlag is 1. The numbered fields below are looked up by
        ''' name through reflection in the dialog, so renaming one breaks the lookup at run time.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
        Dim mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
        Dim mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
        Dim mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        ''' <summary>
        ''' _Chk gives the box's starting state, and the dialog writes each change back into it.
        ''' </summary>
        Dim mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure 帳票ヘッダー項目Data
        Dim mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Dim mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Dim mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure CommandData
        Dim mstrCommand As String
    End Structure

End Module
