Imports Oracle.DataAccess.Client

''' <summary>
''' Accounts-receivable balance (TANFURI) of one company, rep, customer and date. The writes run
''' inside mtrnOracle, which the form begins and commits; on an error they roll it back.
''' </summary>
Public Class clsTANFURI

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    ''' <summary>
    ''' The caller begins this transaction before any write; FncExecute rolls it back when a
    ''' statement fails.
    ''' </summary>
    Public mtrnOracle As OracleTransaction

    ''' <summary>
    ''' These four keys go into every statement through FncCommand and must be set before each call.
    ''' </summary>
    Public gintKAISYA As Integer
    Public glngTANTO As Long
    Public glngKYAKU As Long
    Public gintSDate As Integer

    ''' <summary>
    ''' These are parallel arrays in which element 0 is the record that is read and written.
    ''' SubTANFURI_配列_ReDim must run first, otherwise the arrays are Nothing and index 0 throws.
    ''' </summary>
    Public mdecFKIN() As Decimal
    Public mdecFSORI() As Decimal
    Public mintSETDATE() As Integer
    Public mintHENDATE() As Integer
    Public mintKOSDATE() As Integer
    Public mintKOSTIME() As Integer
    Public mintTNMTNO() As Integer
    Public mstrPGMID() As String

    Private Const KEYS As String = " WHERE KAISYA = :KAISYA AND TANTO = :TANTO AND KYAKU = :KYAKU AND SDATE = :SDATE"

    ''' <summary>
    ''' ReDim without Preserve clears all values; intCnt 0 gives one element.
    ''' </summary>
    Public Sub SubTANFURI_配列_ReDim(ByVal intCnt As Integer)
        ReDim mdecFKIN(intCnt)
        ReDim mdecFSORI(intCnt)
        ReDim mintSETDATE(intCnt)
        ReDim mintHENDATE(intCnt)
        ReDim mintKOSDATE(intCnt)
        ReDim mintKOSTIME(intCnt)
        ReDim mintTNMTNO(intCnt)
        ReDim mstrPGMID(intCnt)
    End Sub

    ''' <summary>Reads the row of the keys into element 0; True when found.</summary>
    Public Function FncTANFURI_Read_Get() As Boolean
        Dim cmd As OracleCommand = FncCommand("SELECT FKIN, FSORI, SETDATE, HENDATE, KOSDATE, KOSTIME, TNMTNO, PGMID FROM TANFURI" & KEYS)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        ' Only the first row is read; when no row matches, element 0 keeps its earlier values.
        FncTANFURI_Read_Get = dr.Read()
        If FncTANFURI_Read_Get Then
            ' A NULL column gives DBNull, which CDec and CInt cannot convert, so the read throws.
            mdecFKIN(0) = CDec(dr(0))
            mdecFSORI(0) = CDec(dr(1))
            mintSETDATE(0) = CInt(dr(2))
            mintHENDATE(0) = CInt(dr(3))
            mintKOSDATE(0) = CInt(dr(4))
            mintKOSTIME(0) = CInt(dr(5))
            mintTNMTNO(0) = CInt(dr(6))
            mstrPGMID(0) = CStr(dr(7))
        End If
        dr.Close()
    End Function

    Public Function FncTANFURI_Insert_Item() As Boolean
        Return FncExecute("INSERT INTO TANFURI (KAISYA, TANTO, KYAKU, SDATE, FKIN, FSORI, SETDATE, HENDATE, KOSDATE, KOSTIME, TNMTNO, PGMID)" &
            " VALUES (:KAISYA, :TANTO, :KYAKU, :SDATE, :FKIN, :FSORI, :SETDATE, :HENDATE, :KOSDATE, :KOSTIME, :TNMTNO, :PGMID)")
    End Function

    ''' <summary>SETDATE stays as it was registered.</summary>
    Public Function FncTANFURI_UpDate_Item() As Boolean
        Return FncExecute("UPDATE TANFURI SET FKIN = :FKIN, FSORI = :FSORI, HENDATE = :HENDATE, KOSDATE = :KOSDATE, KOSTIME = :KOSTIME, TNMTNO = :TNMTNO, PGMID = :PGMID" & KEYS)
    End Function

    Public Function FncTANFURI_Delete_Item() As Boolean
        ' Every row matching the four keys is deleted.
        Return FncExecute("DELETE FROM TANFURI" & KEYS)
    End Function

    Private Function FncCommand(ByVal strSQL As String) As OracleCommand
        ' The keys are added by name, and each statement uses the names its SQL contains.
        FncCommand = New OracleCommand(strSQL, mcnnMate)
        FncCommand.Parameters.Add("KAISYA", gintKAISYA)
        FncCommand.Parameters.Add("TANTO", glngTANTO)
        FncCommand.Parameters.Add("KYAKU", glngKYAKU)
        FncCommand.Parameters.Add("SDATE", gintSDate)
    End Function

    ''' <summary>Writes element 0 (a statement takes the values it names); on an error rolls mtrnOracle back and returns False.</summary>
    Private Function FncExecute(ByVal strSQL As String) As Boolean
        Dim cmd As OracleCommand = FncCommand(strSQL)
        ' All eight values are bound whatever the statement; DELETE names none of them and UPDATE
        ' does not name SETDATE.
        cmd.Parameters.Add("FKIN", mdecFKIN(0))
        cmd.Parameters.Add("FSORI", mdecFSORI(0))
        cmd.Parameters.Add("SETDATE", mintSETDATE(0))
        cmd.Parameters.Add("HENDATE", mintHENDATE(0))
        cmd.Parameters.Add("KOSDATE", mintKOSDATE(0))
        cmd.Parameters.Add("KOSTIME", mintKOSTIME(0))
        cmd.Parameters.Add("TNMTNO", mintTNMTNO(0))
        cmd.Parameters.Add("PGMID", mstrPGMID(0))
        Try
            ' The row count is ignored, so an update or delete that touches no row still returns
            ' True.
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            mtrnOracle.Rollback()
            Return False
        End Try
    End Function

End Class
