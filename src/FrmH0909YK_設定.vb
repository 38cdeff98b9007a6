Imports System.Xml.Serialization

''' <summary>
''' Shift+F5 設定: lists the rows of the screen definition file in a grid; 保存 writes them back in
''' Shift_JIS. The saved file applies at the next start.
''' </summary>
Public Class FrmH0909YK_設定
    Inherits Form

    Public grd設定 As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ColumnCount = 2}
    Public btn保存 As New Button With {.Text = "保存", .Dock = DockStyle.Right}
    Public btn閉じる As New Button With {.Text = "閉じる", .Dock = DockStyle.Right}
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The deserialized value stays boxed in this ValueType field, so each FieldInfo.SetValue in 保存
    ''' changes the same box that Serialize then writes. A variable of the structure's own type
    ''' would hand SetValue a fresh copy each time, and the edits would be lost.
    ''' </summary>
    Private mXml画面定義 As ValueType
    Private serializer As New XmlSerializer(GetType(mFrmH0909YK.XmlData))
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Public Sub New()
        Text = "設定"
        ClientSize = New Size(900, 560)
        Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 32}
        pnl.Controls.Add(btn保存)
        pnl.Controls.Add(btn閉じる)
        Controls.Add(grd設定)
        Controls.Add(pnl)
        grd設定.Columns(0).ReadOnly = True
        grd設定.Columns(1).Width = 720
        AddHandler btn保存.Click, AddressOf btn保存_Click
        AddHandler btn閉じる.Click, Sub() Close()

        ' The file in the system folder is used only when the ini itself came from there
        ' (gintSYS_TYPE = 1) and this file exists there as well; otherwise the application path is
        ' used, so both the read here and the write in 保存 go to that one file.
        mstrXml画面定義_File = gobjCommDB.mstrSYSTEM_DIR & gFrmプリント範囲.mstr画面定義_File
        If gobjCommDB.gintSYS_TYPE <> 1 OrElse Not System.IO.File.Exists(mstrXml画面定義_File) Then
            mstrXml画面定義_File = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        End If
        Using objStreamReader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            mXml画面定義 = serializer.Deserialize(objStreamReader)
        End Using
        ' Each public field of XmlData becomes one grid row, in the order reflection returns the
        ' fields.
        For Each fld As Reflection.FieldInfo In GetType(mFrmH0909YK.XmlData).GetFields()
            grd設定.Rows.Add(fld.Name, fld.GetValue(mXml画面定義))
        Next
    End Sub

    Private Sub btn保存_Click(ByVal sender As Object, ByVal e As EventArgs)
        For Each row As DataGridViewRow In grd設定.Rows
            ' The name in cell 0 finds the field again. Concatenating "" turns an emptied cell
            ' (Nothing) into "", so every field receives a String.
            GetType(mFrmH0909YK.XmlData).GetField(row.Cells(0).Value).SetValue(mXml画面定義, row.Cells(1).Value & "")
        Next
        ' False overwrites the file the grid was loaded from rather than appending to it.
        Using objStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, mXml画面定義)
        End Using
    End Sub

End Class
