' Working replacement for the maker's library TORTERIO.TORTERIOTools.ISHDBConnTools: connection strings and DataSet filling.
Imports System.Data
Imports System.Data.Common

Namespace Global.TORTERIO.TORTERIOTools
    Public Class ISHDBConnTools
        ''' <summary>A System.Data.SQLite connection string for the file.</summary>
        Public Shared Function SQLiteFileToOLEConnectionString(FileName As String) As String
            Return "Data Source=" & FileName & ";FailIfMissing=True"
        End Function

        ''' <summary>An OLE DB (Jet) connection string for the .mdb file.</summary>
        Public Shared Function MDBFileToOLEConnectionString(FileName As String) As String
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName
        End Function

        ''' <summary>
        ''' Runs SqlStr on the open connection and loads the rows into DS.Tables(TableName),
        ''' which is made when missing and emptied first when ClearTable is True.
        ''' </summary>
        Public Shared Function DSFillFromSqlStr(Conn As DbConnection, DS As DataSet, SqlStr As String, TableName As String, ClearTable As Boolean) As Boolean
            Dim table As DataTable = If(DS.Tables(TableName), DS.Tables.Add(TableName))
            If ClearTable Then table.Clear()
            Using cmd As DbCommand = Conn.CreateCommand()
                cmd.CommandText = SqlStr
                Using reader As DbDataReader = cmd.ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace
