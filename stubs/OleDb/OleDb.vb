' STAND-IN for System.Data.OleDb with the Jet engine (Provider Microsoft.Jet.OLEDB.4.0), which Mono lacks.
' Compiled into each program off Windows; it hands on to SQLite (Mono.Data.Sqlite). The connection's
' Data Source names the SQLite file; the other Jet keys are ignored. Only the members the programs call.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Friend Sqlite As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetYear))
            SqliteFunction.RegisterFunction(GetType(JetMonth))
            SqliteFunction.RegisterFunction(GetType(JetIIf))
        End Sub

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim DataSource As String = ""
            For Each Parte As String In ConnectionString.Split(";"c)
                Dim Uguale As Integer = Parte.IndexOf("="c)
                If Uguale > 0 AndAlso Parte.Substring(0, Uguale).Trim().ToLower() = "data source" Then
                    DataSource = Parte.Substring(Uguale + 1).Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            If Not IO.File.Exists(DataSource) Then Throw New OleDbException("Impossibile trovare il file '" & DataSource & "'.")
            ' Calling Open on a connection that is already open makes a new SQLite connection in
            ' its place here, where System.Data.OleDb throws InvalidOperationException instead.
            Sqlite = New SqliteConnection("Data Source=" & DataSource)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbException
        Inherits Exception
        Public Sub New(Messaggio As String)
            MyBase.New(Messaggio)
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)
        Public Function AddWithValue(Nome As String, Valore As Object) As OleDbParameter
            Dim Parametro As New OleDbParameter With {.ParameterName = Nome, .Value = Valore}
            Add(Parametro)
            Return Parametro
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(Testo As String, Connessione As OleDbConnection)
            CommandText = Testo
            Connection = Connessione
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using Comando As SqliteCommand = ComandoSqlite()
                Return Comando.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using Comando As SqliteCommand = ComandoSqlite()
                Return ValoreJet(Comando.ExecuteScalar())
            End Using
        End Function

        Friend Function ComandoSqlite() As SqliteCommand
            ' The same check and message serve ExecuteNonQuery, ExecuteScalar and Fill in this
            ' stub, while the real command names the method that was called.
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            End If
            Dim Comando As SqliteCommand = Connection.Sqlite.CreateCommand()
            Comando.CommandText = JetSql.Traduci(CommandText, Parameters.Count)
            For Indice As Integer = 0 To Parameters.Count - 1
                Comando.Parameters.AddWithValue("@p" & Indice, ValoreSqlite(Parameters(Indice).Value))
            Next
            Return Comando
        End Function

        Private Shared Function ValoreSqlite(Valore As Object) As Object
            If Valore Is Nothing OrElse Valore Is DBNull.Value Then Return DBNull.Value
            If TypeOf Valore Is Date Then Return JetSql.DataSqlite(CDate(Valore))
            If TypeOf Valore Is Boolean Then Return If(CBool(Valore), 1, 0)
            Return Valore
        End Function

        ' Jet has no 64-bit integers: its Long (and AutoNumber, Count) is Int32.
        Friend Shared Function ValoreJet(Valore As Object) As Object
            If TypeOf Valore Is Long AndAlso CLng(Valore) <= Integer.MaxValue AndAlso CLng(Valore) >= Integer.MinValue Then Return CInt(Valore)
            Return Valore
        End Function

        ''' <summary>
        ''' Dispose does nothing in this stub, where the real OleDbCommand releases its resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand

        Public Sub New(Comando As OleDbCommand)
            SelectCommand = Comando
        End Sub

        Public Function Fill(Dati As DataSet, NomeTabella As String) As Integer
            Dim Tabella As DataTable = Dati.Tables(NomeTabella)
            If Tabella Is Nothing Then Tabella = Dati.Tables.Add(NomeTabella)
            Dim Righe As Integer = 0
            ' Fill needs the connection already open here, whereas the real DbDataAdapter.Fill
            ' opens a closed connection itself and closes it again afterwards.
            Using Comando As SqliteCommand = SelectCommand.ComandoSqlite()
                Using Lettore As SqliteDataReader = Comando.ExecuteReader()
                    For Indice As Integer = 0 To Lettore.FieldCount - 1
                        ' Two result columns with the same name share one DataTable column here,
                        ' and the later value wins; the real adapter adds the second as a new
                        ' column with a number appended.
                        If Not Tabella.Columns.Contains(Lettore.GetName(Indice)) Then
                            Dim Tipo As Type = Lettore.GetFieldType(Indice)
                            If Tipo Is GetType(Long) Then Tipo = GetType(Integer)
                            Tabella.Columns.Add(Lettore.GetName(Indice), Tipo)
                        End If
                    Next
                    While Lettore.Read()
                        Dim Riga As DataRow = Tabella.NewRow()
                        For Indice As Integer = 0 To Lettore.FieldCount - 1
                            Riga(Lettore.GetName(Indice)) = OleDbCommand.ValoreJet(Lettore.GetValue(Indice))
                        Next
                        ' Each row read is added as a new row, even when the table has a primary
                        ' key matching an existing row, which the real Fill updates in place.
                        Tabella.Rows.Add(Riga)
                        ' As Fill does (AcceptChangesDuringFill): the rows come in unchanged.
                        Riga.AcceptChanges()
                        Righe += 1
                    End While
                End Using
            End Using
            Return Righe
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' Reads Jet's dialect as Jet does and writes it for SQLite.
    Friend Module JetSql
        Private ReadOnly Top As New Regex("\bSELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)

        Public Function DataSqlite(Data As Date) As String
            Return Data.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Public Function Traduci(Sql As String, NumeroParametri As Integer) As String
            Sql = Regex.Replace(Sql, "\bDELETE\s+[\w\[\]]+\.\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
            ' Literals, parameters (? or @name, bound by position) and #dates#, outside quoted strings.
            Dim Uscita As New StringBuilder
            Dim Parametro As Integer = 0
            Dim Posizione As Integer = 0
            While Posizione < Sql.Length
                Dim Carattere As Char = Sql(Posizione)
                If Carattere = "'"c Or Carattere = """"c Then
                    Dim Fine As Integer = Sql.IndexOf(Carattere, Posizione + 1)
                    If Fine < 0 Then Fine = Sql.Length - 1
                    Uscita.Append(Sql, Posizione, Fine - Posizione + 1)
                    Posizione = Fine + 1
                ElseIf Carattere = "#"c AndAlso Sql.IndexOf("#"c, Posizione + 1) > 0 Then
                    Dim Fine As Integer = Sql.IndexOf("#"c, Posizione + 1)
                    Uscita.Append("'" & DataSqlite(LeggiData(Sql.Substring(Posizione + 1, Fine - Posizione - 1))) & "'")
                    Posizione = Fine + 1
                ElseIf Carattere = "?"c OrElse (Carattere = "@"c AndAlso Posizione + 1 < Sql.Length AndAlso Char.IsLetterOrDigit(Sql(Posizione + 1))) Then
                    Posizione += 1
                    While Carattere = "@"c AndAlso Posizione < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(Posizione)) Or Sql(Posizione) = "_"c)
                        Posizione += 1
                    End While
                    Uscita.Append("@p" & Parametro)
                    Parametro += 1
                Else
                    Uscita.Append(Carattere)
                    Posizione += 1
                End If
            End While
            ' Too few values is an error; Jet ignores the values beyond the markers (a command reused with Parameters left over).
            If Parametro > NumeroParametri Then
                Throw New OleDbException("Nessun valore specificato per alcuni parametri necessari.")
            End If
            Return SpostaTop(Uscita.ToString())
        End Function

        ' Jet reads a date literal month first (#1/15/2026#); it falls back to the day-first form when that can't be.
        Private Function LeggiData(Testo As String) As Date
            Dim Data As Date
            If Date.TryParse(Testo, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, Data) Then Return Data
            Return Date.Parse(Testo, CultureInfo.GetCultureInfo("it-IT"))
        End Function

        ' SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n at the end of its own (sub)query.
        Private Function SpostaTop(Sql As String) As String
            Dim Trovato As Match = Top.Match(Sql)
            While Trovato.Success
                Dim Livello As Integer = 0
                Dim Fine As Integer = Trovato.Index + Trovato.Length
                While Fine < Sql.Length
                    Dim Carattere As Char = Sql(Fine)
                    If Carattere = "'"c Then
                        Fine = Sql.IndexOf("'"c, Fine + 1)
                        If Fine < 0 Then Fine = Sql.Length
                    ElseIf Carattere = "("c Then
                        Livello += 1
                    ElseIf Carattere = ")"c Then
                        If Livello = 0 Then Exit While
                        Livello -= 1
                    ElseIf Carattere = ";"c And Livello = 0 Then
                        Exit While
                    End If
                    Fine += 1
                End While
                Fine = Math.Min(Fine, Sql.Length)
                Sql = Sql.Substring(0, Trovato.Index) & "SELECT " & Trovato.Groups(1).Value &
                    Sql.Substring(Trovato.Index + Trovato.Length, Fine - Trovato.Index - Trovato.Length) &
                    " LIMIT " & Trovato.Groups(2).Value & Sql.Substring(Fine)
                Trovato = Top.Match(Sql)
            End While
            Return Sql
        End Function
    End Module

    <SqliteFunction(Name:="Year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse args(0) Is DBNull.Value Then Return DBNull.Value
            Return Date.Parse(args(0).ToString(), CultureInfo.InvariantCulture).Year
        End Function
    End Class

    <SqliteFunction(Name:="Month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse args(0) Is DBNull.Value Then Return DBNull.Value
            Return Date.Parse(args(0).ToString(), CultureInfo.InvariantCulture).Month
        End Function
    End Class

    <SqliteFunction(Name:="IIf", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetIIf
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) IsNot Nothing AndAlso args(0) IsNot DBNull.Value AndAlso CDbl(args(0)) <> 0 Then Return args(1)
            Return args(2)
        End Function
    End Class
End Namespace
