Imports Oracle.DataAccess.Client

''' <summary>Rep master (TANTO).</summary>
Public Class clsTanto

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public gintKAISYA As Integer
    Public glngTANTO As Long
    Public mstrNAME As String
    Public mintTLEVEL As Integer

    ''' <summary>Reads the name and level of the rep gintKAISYA / glngTANTO; True when found.</summary>
    Public Function FncTANTO_Read_Get() As Boolean
        ' The caller sets gintKAISYA and glngTANTO first; sub担当者 sets them from the company and
        ' the typed code.
        Dim cmd As New OracleCommand("SELECT NAME, TLEVEL FROM TANTO WHERE KAISYA = :KAISYA AND TANTO = :TANTO", mcnnMate)
        cmd.Parameters.Add("KAISYA", gintKAISYA)
        cmd.Parameters.Add("TANTO", glngTANTO)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        ' When the rep is not found, mstrNAME and mintTLEVEL keep the previous rep's values, so
        ' only a True result makes them valid.
        FncTANTO_Read_Get = dr.Read()
        If FncTANTO_Read_Get Then
            mstrNAME = CStr(dr(0))
            mintTLEVEL = CInt(dr(1))
        End If
        dr.Close()
    End Function

End Class
