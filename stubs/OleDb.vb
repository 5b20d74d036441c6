' Stand-in for the ACE OLE DB provider, which runs only on Windows (Mono's System.Data.OleDb classes
' throw NotImplementedException). These classes are in the global namespace, where Visual Basic finds
' them before a file's Imports System.Data.OleDb, so src/ binds to them unchanged. They run the SQL
' that src/ sends on the database file that DATA SOURCE names (Almacen.vb), and read the sheets of an
' Excel workbook with ExcelDataReader.

Public Class OleDbConnection
    Implements IDisposable

    Friend ReadOnly Origen As String, Excel As Boolean

    Public Sub New(cadena As String)
        Origen = Regex.Match(cadena, "DATA SOURCE\s*=\s*([^;]+)", RegexOptions.IgnoreCase).Groups(1).Value.Trim()
        Excel = cadena.IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0
    End Sub

    Public Sub Open()
    End Sub

    Public Sub Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Function CreateCommand() As OleDbCommand
        Return New OleDbCommand With {.Connection = Me}
    End Function
End Class

Public Class OleDbParameterCollection
    Inherits List(Of Object)

    ' Parameters bind by position, as "?" does.
    Public Sub AddWithValue(nombre As String, valor As Object)
        Add(valor)
    End Sub
End Class

Public Class OleDbCommand
    Public Property CommandText As String
    Public Property Connection As OleDbConnection
    Public ReadOnly Property Parameters As New OleDbParameterCollection

    ' On an Excel connection, INSERT INTO T IN 'database' SELECT * FROM [sheet$]: the first row of
    ' the sheet names the columns; returns the number of rows inserted.
    Public Function ExecuteNonQuery() As Integer
        Dim m = Regex.Match(CommandText, "^INSERT INTO (\w+) IN '([^']+)' SELECT \* FROM \[(.+)\$\]$", RegexOptions.IgnoreCase)
        If Not (Connection.Excel AndAlso m.Success) Then Throw New NotSupportedException(CommandText)
        Dim ds = Leer(m.Groups(2).Value), destino = ds.Tables(m.Groups(1).Value)
        Using libro = File.OpenRead(Connection.Origen), hoja = ExcelDataReader.ExcelReaderFactory.CreateReader(libro)
            Do
                If hoja.Name.Equals(m.Groups(3).Value, StringComparison.OrdinalIgnoreCase) AndAlso hoja.Read() Then
                    Dim columnas(hoja.FieldCount - 1) As String
                    For i = 0 To columnas.Length - 1
                        columnas(i) = CStr(hoja.GetValue(i))
                    Next
                    Dim n = 0
                    While hoja.Read()
                        Dim fila = destino.NewRow()
                        For i = 0 To columnas.Length - 1
                            fila(columnas(i)) = If(hoja.GetValue(i), DBNull.Value)
                        Next
                        destino.Rows.Add(fila)
                        n += 1
                    End While
                    Guardar(ds, m.Groups(2).Value)
                    Return n
                End If
            Loop While hoja.NextResult()
        End Using
        Throw New InvalidOperationException("No se encuentra la hoja '" & m.Groups(3).Value & "$' en " & Connection.Origen)
    End Function
End Class

Public Class OleDbDataAdapter
    Public Property SelectCommand As OleDbCommand
    Friend ConConstructor As Boolean

    Public Sub New(comando As OleDbCommand)
        SelectCommand = comando
    End Sub

    ' SELECT * FROM T, or SELECT * FROM T WHERE F >= ? with the parameter an OADate, as Access
    ' compares its dates; the rows go into a new table of that name in ds.
    Public Function Fill(ds As DataSet, nombre As String) As Integer
        Dim m = Consulta(), campo = m.Groups(2).Value
        Dim origen = Leer(SelectCommand.Connection.Origen).Tables(m.Groups(1).Value), tabla = origen.Clone()
        tabla.TableName = nombre
        For Each fila As DataRow In origen.Rows
            If campo = "" OrElse Cumple(fila(campo)) Then tabla.ImportRow(fila)
        Next
        ds.Tables.Add(tabla)
        Return tabla.Rows.Count
    End Function

    ' Sends the changes of the rows to the file, as the builder's commands do: added rows, and
    ' modified or deleted ones found by their original key.
    Public Function Update(tabla As DataTable) As Integer
        If Not ConConstructor Then Throw New InvalidOperationException("Update necesita un OleDbCommandBuilder")
        Dim ds = Leer(SelectCommand.Connection.Origen), destino = ds.Tables(Consulta().Groups(1).Value)
        Dim n = 0
        For Each fila As DataRow In tabla.Rows
            If fila.RowState = DataRowState.Unchanged Then Continue For
            Dim d = If(fila.RowState = DataRowState.Added, destino.NewRow(), destino.Rows.Find(fila(destino.PrimaryKey(0).ColumnName, DataRowVersion.Original)))
            If fila.RowState = DataRowState.Deleted Then
                d.Delete()
            Else
                For Each c As DataColumn In tabla.Columns
                    If Not destino.Columns(c.ColumnName).AutoIncrement Then d(c.ColumnName) = fila(c)
                Next
                If d.RowState = DataRowState.Detached Then destino.Rows.Add(d)
            End If
            n += 1
        Next
        Guardar(ds, SelectCommand.Connection.Origen)
        tabla.AcceptChanges()
        Return n
    End Function

    ' NULL passes no comparison; a date compares as its OADate.
    Private Function Cumple(valor As Object) As Boolean
        Return valor IsNot DBNull.Value AndAlso If(TypeOf valor Is Date, CDate(valor).ToOADate(), CDbl(valor)) >= CDbl(SelectCommand.Parameters(0))
    End Function

    Private Function Consulta() As Match
        Dim m = Regex.Match(SelectCommand.CommandText, "^SELECT \* FROM (\w+)(?: WHERE (\w+) >= \?)?$", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New NotSupportedException(SelectCommand.CommandText)
        Return m
    End Function
End Class

Public Class OleDbCommandBuilder
    Public Sub New(adaptador As OleDbDataAdapter)
        adaptador.ConConstructor = True
    End Sub
End Class
