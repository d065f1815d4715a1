' Stand-in for the ACE OLE DB provider (Provider=Microsoft.ACE.OLEDB.12.0), a Windows DLL: reads the
' workbook at the connection string's Data Source through ExcelDataReader, for the SELECT * FROM
' [Sheet$] that Form1 runs, with the first row as the column names (HDR=YES).
Namespace OleDb
    Public Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Plik As String
        Friend Czytnik As ExcelDataReader.IExcelDataReader

        Public Sub New(ConnectionString As String)
            Plik = New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}("Data Source")
        End Sub

        Public Sub Open()
            Czytnik = ExcelDataReader.ExcelReaderFactory.CreateReader(IO.File.OpenRead(Plik))
        End Sub

        Public Sub Close()
            Czytnik?.Dispose()
            Czytnik = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sql As String, Polaczenie As OleDbConnection

        Public Sub New(Sql As String, Polaczenie As OleDbConnection)
            Me.Sql = Sql
            Me.Polaczenie = Polaczenie
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Polecenie As OleDbCommand

        Public Sub New(Polecenie As OleDbCommand)
            Me.Polecenie = Polecenie
        End Sub

        ''' <summary>Adds the rows of the sheet that the SELECT names, only the first n where it says TOP n.</summary>
        Public Function Fill(Tabela As DataTable) As Integer
            Dim Arkusz = Text.RegularExpressions.Regex.Match(Polecenie.Sql, "\[(.+)\$\]").Groups(1).Value
            Dim Top = Text.RegularExpressions.Regex.Match(Polecenie.Sql, "TOP\s+(\d+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim Ile = If(Top.Success, CInt(Top.Groups(1).Value), Integer.MaxValue)
            Dim Czytnik = Polecenie.Polaczenie.Czytnik
            Do Until Czytnik.Name = Arkusz
                If Not Czytnik.NextResult Then Throw New InvalidOperationException("Could not find the object '" & Arkusz & "$'.")
            Loop
            If Czytnik.Read Then
                For i = 0 To Czytnik.FieldCount - 1
                    Tabela.Columns.Add(If(Czytnik.GetValue(i), "F" & (i + 1)).ToString, GetType(Object))
                Next
            End If
            Dim Wiersze = 0
            Do While Wiersze < Ile AndAlso Czytnik.Read
                Dim Wartosci(Czytnik.FieldCount - 1) As Object
                Czytnik.GetValues(Wartosci)
                Tabela.Rows.Add(Wartosci.Select(Function(w) If(w, DBNull.Value)).ToArray)
                Wiersze += 1
            Loop
            Return Wiersze
        End Function

        Public Sub Dispose()
        End Sub
    End Class
End Namespace
