Imports System.IO
Imports System.Windows.Forms
Imports System.IO.Compression


Public Class Form2
    Dim ConnessioneDB As New OleDb.OleDbConnection
    ' Set by each load: leaves out exported rows unless Mostra tutte is checked.
    Dim SelectSQL As String
    ' The month an invoice is listed and exported in: DataConsegna for rows with Stato below 2 that
    ' have one, DataFat for the others. Only rows with Stato below 2, or 100 and above except 110, count.
    Const AnnoSQL As String = "IIf([Stato]<2 And [DataConsegna] Is Not Null,Year([DataConsegna]),Year([DataFat]))"
    Const MeseSQL As String = "IIf([Stato]<2 And [DataConsegna] Is Not Null,Month([DataConsegna]),Month([DataFat]))"
    Const StatiSQL As String = "(((EFatt.Stato)<2 Or (EFatt.Stato)>=100) And (EFatt.Stato)<>110)"
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' APRE LA CONNESSIONE AL DATABASE
        ConnessioneDB.ConnectionString = ConnStringDati
        If ConnessioneDB.State <> ConnectionState.Open Then ConnessioneDB.Open()
        'LEGGE IL FE PER ESPORTARE X ANNO E MESE
        Dim Data As New DataSet
        Dim Comando As New OleDb.OleDbCommand
        Comando.Connection = ConnessioneDB
        Comando.CommandType = CommandType.Text
        If MostraTutte.Checked = True Then
            SelectSQL = ""
        Else
            SelectSQL = "AND EFatt.Esportata= False"
        End If
        Comando.CommandText = "SELECT DISTINCT " & AnnoSQL & " AS Anno, " & MeseSQL & " AS Mese, Count(EFatt.idef) AS N_Fatt 
        FROM EFatt 
        WHERE (" & StatiSQL & " " & SelectSQL & ") GROUP BY " & AnnoSQL & ", " & MeseSQL
        Dim DatiFatture As New OleDb.OleDbDataAdapter(Comando)
        DatiFatture.Fill(Data, "FattureDaEsportare")


        If Data.Tables("FattureDaEsportare").Rows.Count > 0 Then
            DataGridView1.DataSource = Data.Tables("FattureDaEsportare")
        Else
            DataGridView1.DataSource = Nothing
        End If
        ConnessioneDB.Close()
    End Sub

    Private Sub PulsanteEsporta_Click(sender As Object, e As EventArgs) Handles PulsanteEsporta.Click
        ' CONTROLLO CHE CI SIA UNA RIGA SELEZIONATA
        If DataGridView1.SelectedRows.Count = 0 Then
            MsgBox("E' necessario selezionare almeno un rigo!", MsgBoxStyle.Information)
        Else
            'ESEGUE LA QUERY EFatt x OGNI ITEM SELEZIONATO
            Dim SQLFattureDaEsportare As String = ""
            Dim ParametriSQL As New List(Of Object)
            For Each rigaselezionata As DataGridViewRow In DataGridView1.SelectedRows

                ' One subquery per selected month, joined by " UNION ALL " (11 characters, trimmed
                ' after the loop); for example, two selected months give two subqueries and four
                ' parameters. It selects the rows the grid counts, by the same month.
                SQLFattureDaEsportare = SQLFattureDaEsportare & "SELECT EFatt.*, " & AnnoSQL & " AS Anno, 
                    " & MeseSQL & " AS Mese 
                    FROM EFatt
                    WHERE (((" & AnnoSQL & ")=?) AND 
                    ((" & MeseSQL & ")=?)) AND 
                    " & StatiSQL & " " & SelectSQL & vbCrLf & " UNION ALL "
                ' Anno then Mese for each selected row, in the same order as the two ?
                ' placeholders in its subquery, because OLE DB binds parameters by position and
                ' ignores their names.
                ParametriSQL.Add(rigaselezionata.Cells("Anno").Value)
                ParametriSQL.Add(rigaselezionata.Cells("Mese").Value)
            Next
            ' Taglio ' UNION ALL ' in eccesso
            SQLFattureDaEsportare = SQLFattureDaEsportare.Substring(0, SQLFattureDaEsportare.Length - 11)
            ' CARICO DATASET
            ConnessioneDB.ConnectionString = ConnStringDati
            If ConnessioneDB.State <> ConnectionState.Open Then ConnessioneDB.Open()
            'LEGGE IL FE PER ESPORTARE X ANNO E MESE
            Dim Data As New DataSet
            Dim Comando As New OleDb.OleDbCommand
            Comando.Connection = ConnessioneDB
            Comando.CommandType = CommandType.Text
            Comando.CommandText = SQLFattureDaEsportare
            For Each ValoreParametro As Object In ParametriSQL
                Comando.Parameters.AddWithValue("?", ValoreParametro)
            Next
            Dim DatiFatture As New OleDb.OleDbDataAdapter(Comando)
            DatiFatture.Fill(Data, "FattureDaEsportare")
            ' SPOSTO CARTELLE NELLA TEMPORANEA
            Dim TempPath As String = System.IO.Path.GetTempPath() & "RTFE\Export\"
            ' The export folder is emptied first so the ZIP holds only this run's XML files and
            ' CSV.
            If Directory.Exists(TempPath) Then
                Directory.Delete(TempPath, True)
            End If

            If Not Directory.Exists(TempPath) Then
                Directory.CreateDirectory(TempPath)
            End If
            If Data.Tables("FattureDaEsportare").Rows.Count > 0 Then

                Using writer As StreamWriter = New StreamWriter(TempPath & "FattureXML.csv")
                    Dim rigacsv As String = ""
                    For Each NomeColonna As Object In Data.Tables("FattureDaEsportare").Columns
                        rigacsv = rigacsv & NomeColonna.columnname & "; "
                    Next
                    rigacsv = rigacsv.Substring(0, rigacsv.Length - 2)
                    writer.WriteLine(rigacsv)
                    For Each Rowdati As DataRow In Data.Tables("FattureDaEsportare").Rows
                        ' Rows with no XML file, or whose XML file name has already been copied, are
                        ' skipped: they get neither a copy nor a CSV line, and are not flagged below.
                        If File.Exists(Rowdati.Item("PercorsoXML") & "") AndAlso File.Exists(TempPath & Path.GetFileName(Rowdati.Item("PercorsoXML"))) = False Then
                            File.Copy(Rowdati.Item("PercorsoXML"), TempPath & Path.GetFileName(Rowdati.Item("PercorsoXML")))
                            rigacsv = ""
                            For CounterColumn As Integer = 0 To Rowdati.ItemArray.Length - 1
                                ' The value at column position 2 is written as a bare file name,
                                ' and every other value is written as it is.
                                If CounterColumn = 2 Then
                                    rigacsv = rigacsv & Path.GetFileName(Rowdati.ItemArray(CounterColumn)) & "; "
                                Else
                                    rigacsv = rigacsv & Rowdati.ItemArray(CounterColumn) & "; "
                                End If
                            Next
                            rigacsv = rigacsv.Substring(0, rigacsv.Length - 2)
                            writer.WriteLine(rigacsv)
                        Else
                            Rowdati.Delete()
                        End If


                    Next
                End Using
            End If
            Using saveFileDialog As New SaveFileDialog()
                saveFileDialog.Filter = "File ZIP (*.zip)|*.zip"
                saveFileDialog.Title = "Salva il file ZIP"
                saveFileDialog.FileName = "FattureXML.zip" ' Nome di default

                If saveFileDialog.ShowDialog() = DialogResult.OK Then
                    Dim percorsoFileZip As String = saveFileDialog.FileName

                    ' Creazione del file ZIP
                    Try

                        ' ZipFile.CreateFromDirectory throws if the target file exists, so an
                        ' existing file is removed first.
                        If File.Exists(percorsoFileZip) Then
                            File.Delete(percorsoFileZip)
                        End If

                        ZipFile.CreateFromDirectory(TempPath, percorsoFileZip)
                        MessageBox.Show("File " & percorsoFileZip & " creato con successo.")
                        ' APRO ESPLORA RISORSE NELLA CARTELLA DI DESTINAZIONE
                        Dim CartellaDestinazione As String
                        CartellaDestinazione = IO.Path.GetDirectoryName(percorsoFileZip)
                        Process.Start("explorer.exe", CartellaDestinazione)
                        ' AGGIORNO LO STATO EFatt delle fatture esportate.

                        Dim idList As List(Of Integer) = Data.Tables("FattureDaEsportare").AsEnumerable() _
                                           .Where(Function(row) row.RowState <> DataRowState.Deleted) _
                                           .Select(Function(row) row.Field(Of Integer)("IDEF")) _
                                           .ToList()

                        ' The Esportata flag is set only after the ZIP has been created. It covers
                        ' every loaded IDEF whose file went into the ZIP, and a ZIP failure leaves
                        ' all flags unchanged.
                        If idList.Count > 0 Then
                            ' Creazione della query di aggiornamento
                            Comando.Parameters.Clear()
                            ' The IDs are integers, so they are joined straight into the IN list.
                            Comando.CommandText = String.Format("UPDATE EFatt SET Esportata = True WHERE IDEF IN ({0})", String.Join(",", idList))
                            Comando.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Errore durante la creazione del file ZIP: " & ex.Message)
                    End Try
                End If
            End Using

            ' The temporary folder is also removed when the save dialog is cancelled.
            Directory.Delete(TempPath, True)
            ConnessioneDB.Close()
        End If
    End Sub

    Private Sub MostraTutte_CheckedChanged(sender As Object, e As EventArgs) Handles MostraTutte.CheckedChanged
        ' Re-runs the load so the month list is rebuilt with or without already-exported invoices.
        Form2_Load(sender, e)
    End Sub
End Class
