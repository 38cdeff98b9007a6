Imports Oracle.DataAccess.Client

''' <summary>System master (SYSTM): the first month of the period and the closing day.</summary>
Public Class clsSystm

    Public Structure SYSTMData
        Dim mintKAISYA As Integer
        Dim mintHAJIME As Integer
        Dim mintSIME As Integer
    End Structure

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
    Public mudtSYSTM() As SYSTMData

    Public Sub subシステム_Clear_All()
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>Reads the row of mudtSYSTM(0).mintKAISYA into element 0; True when found.</summary>
    Public Function fncシステム_get() As Boolean
        With mudtSYSTM(0)
            Dim cmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
            cmd.Parameters.Add("KAISYA", .mintKAISYA)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            fncシステム_get = dr.Read()
            If fncシステム_get Then
                .mintHAJIME = CInt(dr(0))
                .mintSIME = CInt(dr(1))
            End If
            dr.Close()
        End With
    End Function

End Class
