Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

''' <summary>
''' The common object: the ini settings, the database connection, the system date, the message
''' master, the log and the end of the program.
''' </summary>
Public Class clsCommDB

    ''' <summary>
    ''' XmlSerializer maps each public field to an element of the same name. Every field is a
    ''' String, so a missing element leaves Nothing.
    ''' </summary>
    Public Structure 初期設定Data
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim XmlTotalPage As String
    End Structure

    Public Xml初期設定 As 初期設定Data
    ''' <summary>
    ''' mstrPATH is the application folder: the ini is looked for there when the system folder has
    ''' none, and a relative log path is resolved under it.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>The system's folder; an ini there (gintSYS_TYPE = 1) wins over the application path.</summary>
    Public mstrSYSTEM_DIR As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mate"
    ''' <summary>
    ''' pfc共通開始 sets this to 1 when the ini is found in mstrSYSTEM_DIR and to 0 otherwise.
    ''' </summary>
    Public gintSYS_TYPE As Integer
    Public mcnnMate As OracleConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String
    Public mstrMsg_2 As String

    Private Const INI_File As String = "\INI\初期設定.xml"
    ''' <summary>
    ''' The ini file is remembered so that psb共通終了 writes to the same file it was read from; pfc共通開始
    ''' must therefore run first.
    ''' </summary>
    Private mstrIni_File As String
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New XmlSerializer(GetType(初期設定Data))

    ''' <summary>Reads the ini; False when it is missing or cannot be read.</summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        If System.IO.File.Exists(mstrSYSTEM_DIR & INI_File) Then
            gintSYS_TYPE = 1
            mstrIni_File = mstrSYSTEM_DIR & INI_File
        Else
            gintSYS_TYPE = 0
            mstrIni_File = mstrPATH & INI_File
        End If
        Try
            Using objStreamReader As New System.IO.StreamReader(mstrIni_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(objStreamReader), 初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string is the ini's Xmlオラクル; if Open fails, the unopened connection
            ' stays in mcnnMate.
            mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub pfcGetSysdate()
        ' The database server's clock is used, not the PC's; HH24MISS such as "090507" becomes the
        ' integer 90507.
        Dim cmd As New OracleCommand("SELECT TO_CHAR(SYSDATE,'YYYYMMDD'), TO_CHAR(SYSDATE,'HH24MISS') FROM DUAL", mcnnMate)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        ' With no row, both values keep what they held before.
        If dr.Read() Then
            mintSYSDATE = CInt(dr(0))
            mintSYSDATE_Time = CInt(dr(1))
        End If
        dr.Close()
    End Sub

    ''' <summary>Message intNo1 into mstrMsg_1 and intNo2 into mstrMsg_2; True when intNo1 is found.</summary>
    Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
        FncGET_MSG = False
        ' Both messages are cleared first, so a number not found leaves "".
        mstrMsg_1 = ""
        mstrMsg_2 = ""
        ' One query fetches both numbers. When they are equal, as in FncGET_MSG(11, 11), the one
        ' row fills both strings because the two checks below are separate Ifs.
        Dim cmd As New OracleCommand("SELECT MSGNO, MSG FROM MSGMST WHERE MSGNO IN (:NO1, :NO2)", mcnnMate)
        cmd.Parameters.Add("NO1", intNo1)
        cmd.Parameters.Add("NO2", intNo2)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        Do While dr.Read()
            If CInt(dr(0)) = intNo1 Then
                mstrMsg_1 = CStr(dr(1))
                FncGET_MSG = True
            End If
            If CInt(dr(0)) = intNo2 Then mstrMsg_2 = CStr(dr(1))
        Loop
        dr.Close()
    End Function

    ''' <summary>Appends one line to the day's log file when logging is on (XmlLOG = "1").</summary>
    Public Sub psbログ出力(ByVal strLog As String)
        ' Any value other than "1", Nothing included, turns logging off.
        If Xml初期設定.XmlLOG <> "1" Then Exit Sub
        Dim strDir As String = Xml初期設定.XmlLOG_PATH
        If Not System.IO.Path.IsPathRooted(strDir) Then strDir = mstrPATH & "\" & strDir
        ' CreateDirectory does nothing when the folder already exists.
        System.IO.Directory.CreateDirectory(strDir)
        ' Each day gets its own file named yyyyMMdd.log, and each line is date, time, terminal and
        ' text, separated by commas.
        System.IO.File.AppendAllText(strDir & "\" & Format(Now(), "yyyyMMdd") & ".log",
            Format(Now(), "yyyy/MM/dd,HH:mm:ss") & "," & Xml初期設定.Xml端末 & "," & strLog & vbCrLf, Shift_JIS)
    End Sub

    ''' <summary>Writes the ini back to the file it was read from.</summary>
    Public Sub psb共通終了()
        Using objStreamWriter As New System.IO.StreamWriter(mstrIni_File, False, Shift_JIS)
            ' The current Xml初期設定 is written, so changes made since pfc共通開始 are kept in the file.
            serializer.Serialize(objStreamWriter, Xml初期設定)
        End Using
    End Sub

End Class
