Imports Oracle.DataAccess.Client

''' <summary>Shares the connection and the common object; this program reads nothing through it.</summary>
Public Class clsKmf

    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB

End Class
