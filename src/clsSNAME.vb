Imports Oracle.DataAccess.Client

''' <summary>Name master (SNAME).</summary>
Public Class clsSNAME

    Public Structure SNAMEData
        Dim mintKAISYA As Integer
        Dim mintMAIN As Integer
        Dim mlngSUB As Long
        Dim mdecVALUE1 As Decimal
    End Structure

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    ''' <summary>
    ''' One element (index 0) carries both the keys and the result.
    ''' </summary>
    Public mudtSNAME(0) As SNAMEData

    ''' <summary>Reads the row of element 0's keys into element 0; True when found.</summary>
    Public Function fncその他名_get() As Boolean
        ' The caller sets mintKAISYA, mintMAIN and mlngSUB of element 0 before calling.
        With mudtSNAME(0)
            Dim cmd As New OracleCommand("SELECT VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", mcnnMate)
            cmd.Parameters.Add("KAISYA", .mintKAISYA)
            cmd.Parameters.Add("MAIN", .mintMAIN)
            cmd.Parameters.Add("SUB", .mlngSUB)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            ' Only the first row is read. When no row is found, mdecVALUE1 keeps its earlier
            ' value, so the result must be checked.
            fncその他名_get = dr.Read()
            If fncその他名_get Then .mdecVALUE1 = CDec(dr(0))
            dr.Close()
        End With
    End Function

End Class
