' Downloads electronic invoices from a certified-mail account over IMAP and records them in the
' EFatt table through OleDb. Received invoices come from the Inbox and issued ones from the Sent
' folder, and ImportaFatture imports files the user picks from disk. Mail flows DownloadMessages
' or DownloadMessagesSent → SfogliaAllegati → SalvaXML, which in turn calls GestioneNotifica for
' notices; disk files flow ImportaFatture → ImportaTuttiFileCartelleAnnidate → ImportaFile. These
' paths share the IMAP credentials, the %TEMP%\RTFE\ scratch folder (wiped and recreated for each
' attachment or zip), Form1's progress bar and the archive tree
' PercorsoDati\FattureElettroniche\<year>\<subfolder>; a False result from the Boolean helpers
' stops the caller's loop. The remaining procedures only print server details to the console.
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography.Pkcs
Imports System.Text
Imports System.Xml
Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MailKit.Security
Imports MimeKit
Imports RTFE.Globali

Module ImapExamples

    ''' <summary>
    ''' Module fields are initialised once, the first time the module is used, so later changes to
    ''' the global PEC settings are not seen by these three fields.
    ''' </summary>
    Private Username As String = PEC_Ditta
    Private Password As String = PEC_Psw
    Private ServerIMAP As String = Server_IMAP

    ''' <summary>
    ''' Finds the resume point in EFatt, then fetches only newer Inbox messages from the invoicing
    ''' sender. Each one is handed to SfogliaAllegati with Stato 1, which archives and records the
    ''' invoice carried by the message embedded inside it.
    ''' </summary>
    Public Sub DownloadMessages(connessioneDB As OleDbConnection, PercorsoDati As String, piva As String)


        ' The archive root must exist before SalvaXML builds its year subfolders under it.
        If Not Directory.Exists(PercorsoDati & "\FattureElettroniche") Then
            System.IO.Directory.CreateDirectory(PercorsoDati & "\FattureElettroniche")
        End If

        Using client As New ImapClient()

            Dim LastUidPec As Long
            Dim ListaRicevute As DataRowCollection

            Dim TuttiUID As IList(Of UniqueId)

            Try
                ' Any failure in connect, login or opening the Inbox is shown to the user and ends
                ' the sub; the Using block still disposes the client.
                client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)

                client.Authenticate(Username, Password)

                ' The Inbox folder is always available on all IMAP servers...
                client.Inbox.Open(FolderAccess.ReadOnly)

            Catch ex As Exception
                MsgBox("Errore PEC: " & ex.Message)
                Exit Sub
            End Try

            ' Selects only messages whose sender contains the given text. Reversing the list
            ' changes the server's result order, which for UID searches is normally ascending.
            TuttiUID = client.Inbox.Search(SearchQuery.FromContains("pec.fatturapa.it"))


            TuttiUID = TuttiUID.Reverse.ToList


            ' The caller may pass the connection closed; it is closed again once the resume data
            ' has been read, before the long download loop.
            If connessioneDB.State <> ConnectionState.Open Then
                connessioneDB.Open()
            End If

            ' The newest received row (Stato below 3), by delivery date and then UID, gives the
            ' first guess for the last UID already processed and its delivery date.
            Dim SQLstring As String = "SELECT top 1 UIDPec, DataConsegna FROM EFatt WHERE (Stato < 3) ORDER BY DataConsegna DESC, UIDPec DESC;"
            Dim Comando As New OleDbCommand(SQLstring, connessioneDB)
            Dim da As New OleDbDataAdapter(Comando)
            Dim ds As New DataSet()
            da.Fill(ds, "Ricevute")
            LastUidPec = 0
            Dim DataUltima As Date = Date.MinValue

            If ds.Tables("Ricevute").Rows.Count > 0 Then
                Dim row As DataRow = ds.Tables("Ricevute").Rows(0)
                LastUidPec = Convert.ToInt64(row("UIDPec"))
                DataUltima = Convert.ToDateTime(row("DataConsegna"))
            End If

            ' ControllaCorretezza records whether the corrected lookup below has already filled
            ' ListaRicevute, so the default lookup is skipped.
            Dim ControllaCorretezza As Boolean = False
            Dim culture As New System.Globalization.CultureInfo("en-US")
            ' Finds the earliest delivery date among issued rows that came from mail (Stato 100
            ' with a UID). Ordering is ascending on DataConsegna, so TOP 1 is the oldest.
            SQLstring = "SELECT top 1 DataConsegna FROM EFatt WHERE (Stato = 100 AND UIDPec > 0) ORDER BY DataConsegna, UIDPec DESC;"
            Comando = New OleDbCommand(SQLstring, connessioneDB)
            da = New OleDbDataAdapter(Comando)
            da.Fill(ds, "InviateCheck")
            Dim DataMinimaValida As Date = Date.MaxValue

            If ds.Tables("InviateCheck").Rows.Count > 0 Then
                DataMinimaValida = Convert.ToDateTime(ds.Tables("InviateCheck").Rows(0)("DataConsegna"))

                ' When an issued row is older than the newest received one, the resume point moves
                ' back to the newest received row delivered before that date. Example: DataUltima
                ' 10 March and DataMinimaValida 5 March pick, say, UID 400 delivered 4 March, and
                ' the exclusion list then takes every received UID delivered after 3 March.
                If DataMinimaValida < DataUltima Then
                    ' Dates are written with the en-US culture inside # delimiters so the SQL date
                    ' literal is read month first, whatever the PC's regional settings.
                    SQLstring = "SELECT top 1 UIDPec, DataConsegna FROM EFatt WHERE (Stato < 3 AND DataConsegna < #" & DataMinimaValida.ToString(culture) & "#) ORDER BY DataConsegna DESC, UIDPec DESC;"
                    Comando = New OleDbCommand(SQLstring, connessioneDB)
                    da = New OleDbDataAdapter(Comando)
                    da.Fill(ds, "RicevuteCorrect")
                    If ds.Tables("RicevuteCorrect").Rows.Count > 0 Then
                        Dim row As DataRow = ds.Tables("RicevuteCorrect").Rows(0)
                        LastUidPec = Convert.ToInt64(row("UIDPec"))
                        DataUltima = Convert.ToDateTime(row("DataConsegna"))

                        SQLstring = "SELECT UIDPec FROM EFatt WHERE (Stato < 3 AND DataConsegna > #" & DataMinimaValida.AddDays(-2).ToString(culture) & "#) ORDER BY DataConsegna DESC, UIDPec DESC;"
                        Comando = New OleDbCommand(SQLstring, connessioneDB)
                        da = New OleDbDataAdapter(Comando)
                        da.Fill(ds, "ListaRicevuteCorrect")
                        ListaRicevute = ds.Tables("ListaRicevuteCorrect").Rows
                        ControllaCorretezza = True
                    End If

                End If

            End If

            If Not ControllaCorretezza Then
                ' Default exclusion list: received UIDs delivered after the day before DataUltima
                ' (after 9 March for a DataUltima of 10 March). With no earlier rows DataUltima
                ' stays Date.MinValue and is used unchanged, so every received row is listed.
                SQLstring = "SELECT UIDPec FROM EFatt WHERE (Stato < 3 AND DataConsegna > #" & If(DataUltima = Date.MinValue, DataUltima, DataUltima.AddDays(-1)).ToString(culture) & "#) ORDER BY DataConsegna DESC, UIDPec DESC;"
                Comando = New OleDbCommand(SQLstring, connessioneDB)
                da = New OleDbDataAdapter(Comando)
                da.Fill(ds, "ListaRicevuteCorrect")
                ListaRicevute = ds.Tables("ListaRicevuteCorrect").Rows
            End If
            connessioneDB.Close()
            ' Passaggio counts only messages that actually carried an embedded message, so the bar
            ' can end short of its maximum.
            Dim Passaggio As Long = 0
            ' With no stored UID every matching message is processed. Otherwise UIDs up to
            ' LastUidPec are dropped, and then any UID already present in ListaRicevute. Example:
            ' LastUidPec 400, search 398..405 and stored 402 leave 401, 403, 404 and 405.
            If LastUidPec > 0 Then
                TuttiUID = TuttiUID.Where(Function(uid) uid.Id > LastUidPec).ToList()
                If Not ListaRicevute Is Nothing Then
                    If ListaRicevute.Count > 0 Then
                        Dim usedIds As HashSet(Of Integer) = ListaRicevute.Cast(Of DataRow)().Select(Function(row) Convert.ToInt32(row.ItemArray(0))).ToHashSet()

                        TuttiUID = TuttiUID.Where(Function(uid) Not usedIds.Contains(uid.Id)).ToList()
                    End If
                End If
            End If

            Form1.ProgressBar1.Minimum = 0
            ' The maximum is the number of candidate messages left after filtering.
            Form1.ProgressBar1.Maximum = TuttiUID.Count()
            Form1.TextCaricamento.Text = "Carico le nuove fatture ricevute"
            For Each uid As UniqueId In TuttiUID
                ' The whole message is downloaded and also saved as <uid>.eml in the current
                ' working directory; that copy is removed below only after its embedded message
                ' has been processed.
                Dim message = client.Inbox.GetMessage(uid)

                ' The header date converted to UTC becomes the delivery date stored in EFatt for
                ' every file found in this message.
                Dim DataConsegna As Date = message.Date.UtcDateTime
                message.WriteTo(String.Format("{0}.eml", uid))
                ' TrovaEML returns the first body part that is itself a message. Mails without one
                ' are passed over without touching the progress bar.
                Dim EmlAllegato = TrovaEML(message)
                Dim anno As String
                If Not IsNothing(EmlAllegato) Then
                    ' The year of the header date, at its own offset, names the archive year
                    ' folder; Stato 1 sends the files to the Ricevute subfolder.
                    anno = message.Date.Year
                    ' A False from SfogliaAllegati means the user cancelled, so the remaining
                    ' messages wait for the next run; the client is still disconnected below.
                    If Not SfogliaAllegati(connessioneDB, EmlAllegato.Message, PercorsoDati, anno, uid.Id, DataConsegna, piva, 1) Then
                        Exit For
                    End If

                    System.IO.File.Delete(String.Format("{0}.eml", uid))
                    Passaggio += 1
                    Form1.ProgressBar1.Value = Passaggio

                    Form1.Refresh()
                End If


            Next
            client.Disconnect(True)
        End Using
        Form1.TextCaricamento.Text = ""

        Form1.ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Finds the last issued invoice already stored, scans the Sent folder for newer messages
    ''' addressed to the exchange-system address, and passes them oldest first to SfogliaAllegati
    ''' with Stato 100. Unlike the Inbox path, the sent message itself carries the attachments.
    ''' </summary>
    Public Sub DownloadMessagesSent(connessioneDB As OleDbConnection, PercorsoDati As String, piva As String)
        If Not Directory.Exists(PercorsoDati & "\FattureElettroniche") Then
            System.IO.Directory.CreateDirectory(PercorsoDati & "\FattureElettroniche")
        End If
        ' The client is created outside a Using block; on the failure path below it is disposed
        ' explicitly before leaving.
        Dim client As New ImapClient()
        Dim LastUidPec As Long

        Dim sent As IMailFolder
        Dim allUids As IList(Of UniqueId)
        Dim SQLstring As String
        Dim Comando As OleDbCommand
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Try
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)
            client.Authenticate(Username, Password)

            sent = client.GetFolder(SpecialFolder.Sent)

            sent.Open(FolderAccess.ReadOnly)
            ' Keeps only messages whose recipient contains Email_SDI; the list is then reversed so
            ' the scan below meets the highest UIDs first.
            allUids = sent.Search(SearchQuery.ToContains(Email_SDI))

            allUids = allUids.Reverse.ToList


        Catch ex As Exception
            MsgBox("Errore PEC: " & ex.Message)
            client.Dispose()
            Exit Sub
        End Try



        If connessioneDB.State <> ConnectionState.Open Then
            connessioneDB.Open()
        End If

        ' The newest issued or notified row (Stato 100 or more) with a delivery date gives the
        ' stop point for the scan: its date and its UID.
        SQLstring = "SELECT TOP 1 UIDPec, DataConsegna FROM EFatt WHERE Stato >= 100 AND DataConsegna IS NOT NULL ORDER BY DataConsegna DESC, UIDPec DESC;"
        Comando = New OleDbCommand(SQLstring, connessioneDB)
        da = New OleDbDataAdapter(Comando)
        ds = New DataSet()
        da.Fill(ds, "Inviate")

        Dim DataRicevuta As Date = Date.MinValue
        LastUidPec = 0
        If ds.Tables("Inviate").Rows.Count > 0 Then
            With ds.Tables("Inviate").Rows(0)
                LastUidPec = Convert.ToInt64(.Item("UIDPec"))
                ' Nz turns a null DataConsegna into Date.MinValue so Convert.ToDateTime receives a
                ' date rather than DBNull.
                DataRicevuta = Convert.ToDateTime(Nz(.Item("DataConsegna"), Date.MinValue))
            End With
        End If
        ' Without a dated row the stop point falls back to the highest stored UID, and the UID
        ' list is cut to larger UIDs at once. In this branch DataRicevuta usually stays
        ' Date.MinValue, so the date test in the scan never stops it.
        If DataRicevuta = Date.MinValue Then 'Controllo che sia presente nella priva query, se i dati sono ancora non sincronizzati
            SQLstring = "SELECT TOP 1 UIDPec, DataConsegna FROM EFatt WHERE Stato >= 100 ORDER BY UIDPec DESC;"
            Comando = New OleDbCommand(SQLstring, connessioneDB)
            da = New OleDbDataAdapter(Comando)
            da.Fill(ds, "Inviate1")
            If ds.Tables("Inviate1").Rows.Count > 0 Then
                With ds.Tables("Inviate1").Rows(0)
                    LastUidPec = Convert.ToInt64(.Item("UIDPec"))
                    DataRicevuta = Convert.ToDateTime(Nz(.Item("DataConsegna"), Date.MinValue))
                End With
            End If

            If LastUidPec > 0 Then
                allUids = allUids.Where(Function(uid) uid.Id > LastUidPec).ToList()
            End If
        End If

        ' Closed before the scan; SalvaXML reopens the connection for each file it records.
        connessioneDB.Close()


        Dim uids2 As IList(Of UniqueId) = New List(Of UniqueId)

        Dim AnnoAccoglienza As String
        Dim DataAccoglienza As Date

        ' Scans newest first and stops at the first message older than the stored delivery date or
        ' carrying the stored UID. Example: DataRicevuta 10 March and LastUidPec 700 with UIDs 705
        ' (12 March), 703 (11 March), 700 collect 705 and 703. Each candidate is downloaded whole
        ' just to read its date.
        For Each uid In allUids
            Dim message As MimeMessage = sent.GetMessage(uid)
            DataAccoglienza = message.Date.UtcDateTime
            AnnoAccoglienza = message.Date.Year
            If DataAccoglienza < DataRicevuta Then
                Exit For
            End If

            If LastUidPec = uid.Id Then
                Exit For
            End If
            uids2.Add(uid)
        Next

        Dim Passaggio As Long = 0
        ' Reversed so the oldest new message is recorded first. If the loop stops early, the
        ' newest stored row is then the last one processed, and the next run's resume point does
        ' not pass over the rest.
        uids2 = uids2.Reverse.ToList()
        Form1.ProgressBar1.Minimum = 0
        Form1.ProgressBar1.Maximum = uids2.Count()
        Form1.TextCaricamento.Text = "Carico le fatture inviate"

        For Each uid In uids2

            Dim message = sent.GetMessage(uid)

            Dim DataFatt As Date
            Dim datecon As New DateTimeOffset

            datecon = message.Date

            DataFatt = datecon.UtcDateTime
            Dim anno As String = datecon.Year
            ' Stato 100 makes SalvaXML archive under Inviate and take the customer as the
            ' counterparty; a False return ends the run.
            If Not SfogliaAllegati(connessioneDB, message, PercorsoDati, anno, uid.Id, DataFatt, piva, 100) Then
                Exit For
            End If

            Passaggio += 1
            Form1.ProgressBar1.Value = Passaggio

            Form1.Refresh()


        Next
        sent.Close()
        client.Disconnect(True)
        Form1.ProgressBar1.Value = 0
        Form1.TextCaricamento.Text = ""



    End Sub

    'Procedura che importa le fatture precedentemente memorizzate su Drive in apposite caretelle
    Public Sub ImportaFatture(connessioneDB As OleDbConnection, percorso As String, PIVA As String)
        ' Lets the user pick .xml, .p7m or .zip files. Zip files are unpacked into the scratch
        ' folder and imported recursively; plain files whose names classify as FATTURA go straight
        ' to ImportaFile.
        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.Title = "Seleziona i files da importare (Utilizzare i tasti Ctrl o Maius per selezione multipla)"
        fd.Filter = "File XML, P7M  e Zip (*.xml;*.p7m;*.zip)|*.xml;*.p7m;*.zip"
        fd.Multiselect = True
        If fd.ShowDialog() = DialogResult.OK Then
            Form1.Cursor = Cursors.WaitCursor


            Dim files() As String = fd.FileNames
            ' The bar starts at 1 here, so every reset below uses 1 rather than 0 to stay within
            ' range.
            Form1.ProgressBar1.Minimum = 1
            Form1.ProgressBar1.Maximum = files.Length
            Form1.ProgressBar1.Value = 1
            Form1.TextCaricamento.Text = "Importazione fatture..."
            Dim Passaggio As Long = 0
            For Each filepath In files
                ' The extension test is case-sensitive: a name ending in .ZIP takes the other
                ' branch, where VerificaSoloNomiFileFatture rejects it as neither .xml nor .p7m.
                If System.IO.Path.GetExtension(filepath) = ".zip" Then
                    ' The same scratch folder is used by SfogliaAllegati. It is wiped first so
                    ' files from an earlier extraction are not imported again and
                    ' ExtractToDirectory does not fail on names that already exist.
                    Dim tempDir As String = System.IO.Path.GetTempPath() & "RTFE\"
                    If System.IO.Directory.Exists(tempDir) Then
                        System.IO.Directory.Delete(tempDir, True)
                    End If

                    ' Crea la cartella temporanea se non esiste
                    If Not System.IO.Directory.Exists(tempDir) Then
                        Directory.CreateDirectory(tempDir)
                    End If
                    ' Estrai lo zip nella cartella temporanea
                    System.IO.Compression.ZipFile.ExtractToDirectory(filepath, tempDir)

                    ' Tratta i singoli files
                    ImportaTuttiFileCartelleAnnidate(tempDir, connessioneDB, percorso, PIVA)
                    ' The nested import has set the bar to its own folder's file count; the
                    ' maximum is restored to the number of selected files.
                    Form1.ProgressBar1.Maximum = files.Length
                    ' Rimuovi la cartella temporanea al termine
                    System.IO.Directory.Delete(tempDir, True)

                Else
                    ' A False from ImportaFile means the user chose to abort. The loop stops, but
                    ' the completion message below is still shown.
                    If VerificaSoloNomiFileFatture(Path.GetFileName(filepath)) = "FATTURA" Then
                        If Not ImportaFile(filepath, connessioneDB, percorso, PIVA) Then
                            Exit For
                        End If
                    End If

                End If

                Passaggio += 1
                Form1.ProgressBar1.Value = Passaggio
            Next

            Form1.ProgressBar1.Value = 1
            Form1.TextCaricamento.Text = ""
            ' The grid is refreshed so the new EFatt rows appear.
            Form1.AggiornaDatagrid()
            Beep()
            MsgBox("Importazione completata con successo.", MsgBoxStyle.Information)
        End If
        Form1.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Imports the files of one folder, then recurses into each subfolder. The progress bar is
    ''' resized to each folder's own file count, so it restarts for every level.
    ''' </summary>
    Public Sub ImportaTuttiFileCartelleAnnidate(Cartella As String, ConnessioneDB As OleDbConnection, percorso As String, PIVA As String)
        Form1.ProgressBar1.Minimum = 1
        Form1.TextCaricamento.Text = "Importazione files"
        Dim ElementiCartella As Integer = Directory.GetFiles(Cartella).Length
        Form1.ProgressBar1.Maximum = ElementiCartella
        Dim Passaggio As Long = 0
        ' Gestisci i file della cartella corrente
        For Each fileTrovato In Directory.GetFiles(Cartella)
            If VerificaSoloNomiFileFatture(Path.GetFileName(fileTrovato)) = "FATTURA" Then
                ' A cancel stops only this folder's files; the subfolders are still visited below.
                If Not ImportaFile(fileTrovato, ConnessioneDB, percorso, PIVA) Then
                    Exit For
                End If


            End If
            Passaggio += 1
            Form1.ProgressBar1.Value = Passaggio

        Next

        ' Gestisci le sottocartelle
        For Each subDir In Directory.GetDirectories(Cartella)
            ImportaTuttiFileCartelleAnnidate(subDir, ConnessioneDB, percorso, PIVA)
        Next
        Form1.TextCaricamento.Text = ""
    End Sub

    ''' <summary>
    ''' Imports one invoice file picked from disk: decodes .p7m, reads the invoice XML and optional
    ''' metadata, works out the direction from the VAT numbers, adds the counterparty if needed,
    ''' inserts an EFatt row and copies the file into the archive. It returns False only when the
    ''' user asks to stop; skipped or unreadable files return True.
    ''' </summary>
    Public Function ImportaFile(NomeFileConPercorso As String, connessioneDB As OleDbConnection, percorso As String, PIVA As String) As Boolean 'Ricevute Or Inviate
        Dim DataAccoglienza As Date
        Dim Risposta As Boolean
        Dim FileP7M As Boolean = False
        ' Built from the name as picked, before any .p7m is stripped. For "X.xml.p7m" the metadata
        ' file looked for is "X.xml.p7m_metaDato.xml".
        Dim NomeFileMetaDati As String = NomeFileConPercorso & "_metaDato.xml"
        'VERIFICO LA PRESENZA DI P7M
        If Path.GetExtension(NomeFileConPercorso).ToLower() = ".p7m" Then
            ' Decoding writes the unsigned XML next to the .p7m, and the path is switched to it.
            ' If decoding fails no such file exists, so the File.Exists test below skips the file
            ' and returns True.
            DecodificaFileP7m(NomeFileConPercorso)
            NomeFileConPercorso = NomeFileConPercorso.Substring(0, Len(NomeFileConPercorso) - 4)
            FileP7M = True
        End If
        If File.Exists(NomeFileConPercorso) Then

            If File.Exists(NomeFileMetaDati) Then
                Dim metaDatoXml As New XmlDocument()
                metaDatoXml.Load(NomeFileMetaDati)
                Dim namespaces As XmlNamespaceManager = New XmlNamespaceManager(metaDatoXml.NameTable)
                ' Aggiungi il namespace ed un prefisso
                namespaces.AddNamespace("ns", "urn:xml.fatturazione.sogei.it")
                ' Takes the first 10 characters of the metadata's dataaccoglienza value as
                ' yyyy-MM-dd. Without a metadata file DataAccoglienza keeps its default value,
                ' which later selects the INSERT without DataConsegna.
                DataAccoglienza = Date.ParseExact(Left(metaDatoXml.SelectSingleNode("/ns:metadatiFattura/ns:metadato[ns:nome='dataaccoglienza']/ns:valore", namespaces).InnerText, 10), "yyyy-MM-dd", Nothing) 'Leggo la data di ricezione
            End If
            Dim FatturaXML As XmlDocument = New XmlDocument()

            Try
                ' Unparsable XML is reported, the decoded copy is removed, and True lets the
                ' import continue with the next file.
                FatturaXML.Load(NomeFileConPercorso)   'Carica Fattura
            Catch ex As Exception
                MsgBox("Fattura non corretta: " & NomeFileConPercorso, MsgBoxStyle.Exclamation)
                If FileP7M Then
                    File.Delete(NomeFileConPercorso)
                End If
                Return True
            End Try

            'VERIFICHE GENERICHE FATTURE
            Dim FormatoTrasmissione = LeggiValoreElemento(FatturaXML, "FormatoTrasmissione") 'Formato Trasmissione v1.2
            ' Only these two FormatoTrasmissione codes are imported; any other value leads to the
            ' OK/Cancel prompt at the end.
            If FormatoTrasmissione = "FPR12" Or FormatoTrasmissione = "FPA12" Then 'Fattura elettronica PA v 1.2
                'LETTURA DATI CEDENTE PRESTATORE
                Dim Denominazione As String = LeggiValoreElemento(FatturaXML, "CedentePrestatore/DatiAnagrafici/Anagrafica/Denominazione")
                ' When no company name is given, the person's surname and first name are joined
                ' with a space.
                If Denominazione = "" Then
                    Denominazione = LeggiValoreElemento(FatturaXML, "CedentePrestatore/DatiAnagrafici/Anagrafica/Cognome") & " " & LeggiValoreElemento(FatturaXML, "CedentePrestatore/DatiAnagrafici/Anagrafica/Nome")
                End If
                Dim Indirizzo = LeggiValoreElemento(FatturaXML, "CedentePrestatore/Sede/Indirizzo")
                Dim CAP = LeggiValoreElemento(FatturaXML, "CedentePrestatore/Sede/CAP")
                Dim Comune = LeggiValoreElemento(FatturaXML, "CedentePrestatore/Sede/Comune")
                Dim Provincia = LeggiValoreElemento(FatturaXML, "CedentePrestatore/Sede/Provincia")
                Dim Nazione = LeggiValoreElemento(FatturaXML, "CedentePrestatore/Sede/Nazione")
                Dim IVAPaese = LeggiValoreElemento(FatturaXML, "CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdPaese")

                Dim PartitaIva = Trim(LeggiValoreElemento(FatturaXML, "CedentePrestatore/DatiAnagrafici/IdFiscaleIVA/IdCodice"))

                'LETTURA DATI CESSIONARIO COMMITTENTE
                Dim DenominazioneCC As String = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/Anagrafica/Denominazione")
                If DenominazioneCC = "" Then
                    DenominazioneCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/Anagrafica/Cognome") & " " & LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/Anagrafica/Nome")
                End If

                Dim IndirizzoCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/Sede/Indirizzo")
                Dim CAPCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/Sede/CAP")
                Dim ComuneCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/Sede/Comune")
                Dim ProvinciaCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/Sede/Provincia")
                Dim NazioneCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/Sede/Nazione")
                Dim IVAPaeseCC = LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdPaese")

                Dim PartitaIvaCC = Trim(LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice"))

                ' The invoice date is parsed exactly as yyyy-MM-dd and sets the archive year
                ' folder.
                Dim DataFatt = Date.ParseExact(LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/Data"), "yyyy-MM-dd", Nothing) 'Data fattura
                Dim NumFat = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/Numero")
                Dim TD = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/TipoDocumento")
                Dim TotFat = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/ImportoTotaleDocumento")

                ' The direction comes from which party's VAT code equals PIVA. The customer side
                ' is tested first, so a document where both sides match counts as received (True);
                ' a match only on the supplier side makes it issued (False).
                Dim FatturaPassivaTrattata As Boolean = True

                If PartitaIvaCC = PIVA Then 'Verifico che sia la fattura inerente alla Partita Iva della azienda in uso
                    FatturaPassivaTrattata = True
                ElseIf PartitaIva = PIVA Then
                    FatturaPassivaTrattata = False
                Else
                    ' Once the user has chosen to ignore these warnings, later unrelated invoices
                    ' are skipped silently; nothing in this module clears the flag.
                    If IgnoraMessaggioFatturaNonNostra Then
                        Return True
                    End If

                    Dim Risp1 As MsgBoxResult = MsgBox("File Fattura " & NomeFileConPercorso & " non è inerente alla Azienda in uso." & vbCrLf &
                                                  "Non verrà importato." & vbCrLf & "Selezionare SI per il successivo " & vbCrLf & "NO per ignorare altri avvisi simili o Annulla per interrompere l'importazione.", MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Information + MsgBoxStyle.OkCancel)
                    If FileP7M Then
                        File.Delete(NomeFileConPercorso)
                    End If
                    ' Yes continues with the next file, No also continues and silences further
                    ' warnings of this kind, and any other answer returns False to stop the
                    ' import.
                    If Risp1 = MsgBoxResult.Yes Then
                        Return True
                    ElseIf Risp1 = MsgBoxResult.No Then
                        IgnoraMessaggioFatturaNonNostra = True
                        Return True
                    Else
                        Return False
                    End If
                End If

                'Aggiungo/Verifico la presenza del fornitore nel Database
                Dim SqlCmd As New OleDbCommand
                If connessioneDB.State <> ConnectionState.Open Then
                    connessioneDB.Open()
                End If
                SqlCmd.Connection = connessioneDB
                SqlCmd.CommandType = CommandType.Text
                ' Example: percorso "D:\Dati", a received "IT01_ABC.xml.p7m" dated 2023 gives
                ' "D:\Dati\FattureElettroniche\2023\Ricevute\IT01_ABC.xml.p7m". The .p7m is
                ' appended again so the signed original is what gets archived and referenced.
                Dim PercorsoCompletoFile As String = percorso & "\FattureElettroniche\" & Year(DataFatt) & IIf(FatturaPassivaTrattata, "\Ricevute\", "\Inviate\") & Path.GetFileName(NomeFileConPercorso) & IIf(FileP7M, ".p7m", "")
                PercorsoCompletoFile.Replace("\Ricevute\", "Ricevute\Contabilizzate\")
                Dim SQLstring As String = "SELECT top 1 PercorsoXML FROM EFatt
                                WHERE ((PercorsoXML) LIKE @NomeFile);"
                Dim Comando As New OleDbCommand(SQLstring, connessioneDB)
                ' Matches on the name without its last extension, so for "IT01_ABC.xml.p7m" the
                ' pattern is "%IT01_ABC.xml%", which finds both signed and unsigned stored copies.
                Comando.Parameters.AddWithValue("@NomeFile", "%" & Path.GetFileNameWithoutExtension(PercorsoCompletoFile) & "%")

                Dim AppoNomeFileDB As String = Convert.ToString(Comando.ExecuteScalar)
                ' A file counts as already imported only when a row exists and its stored file is
                ' still on disk; otherwise a new row is inserted.
                If AppoNomeFileDB > "" And File.Exists(AppoNomeFileDB) Then
                    If IgnoraMessaggioFilePresente Then
                        Return True
                    End If

                    ' Same three-way answer as the unrelated-invoice prompt, with its own ignore
                    ' flag.
                    Dim Risp As MsgBoxResult = MsgBox("File Fattura " & NomeFileConPercorso & " è già presente in archivio." & vbCrLf &
                                                 "Non verrà importato." & vbCrLf & "Selezionare SI per il successivo " & vbCrLf & "NO per ignorare altri avvisi o Annulla per interrompere l'importazione.", MsgBoxStyle.OkCancel + MsgBoxStyle.Information + MsgBoxStyle.AbortRetryIgnore)
                    If FileP7M Then
                        'CANCELLO IL FILE ESTRATTO
                        File.Delete(NomeFileConPercorso)
                    End If
                    If Risp = MsgBoxResult.Yes Then
                        Return True
                    ElseIf Risp = MsgBoxResult.No Then
                        IgnoraMessaggioFilePresente = True
                        Return True
                    Else
                        Return False
                    End If
                End If
                'Lettura Codice Univoco
                'LETTURA ID RecordCFEF

                Dim AppoDenominazione As String = IIf(FatturaPassivaTrattata, Left(Denominazione, 10).Replace("'", "''"), Left(DenominazioneCC, 10).Replace("'", "''"))

                SQLstring = "SELECT DISTINCT TOP 1 [clienti e fornitori].[ID cf] FROM [clienti e fornitori] WHERE ((([clienti e fornitori].picf) = @piva ) And (([clienti e fornitori].cliente) = @cliente)) AND [clienti e fornitori].denominazione Like '%" & AppoDenominazione & "%' ORDER BY [clienti e fornitori].[ID cf] DESC"

                SqlCmd.CommandText = SQLstring
                SqlCmd.Parameters.Clear()
                SqlCmd.Parameters.AddWithValue("@piva", IIf(FatturaPassivaTrattata, PartitaIva, PartitaIvaCC))
                ' The cliente flag is searched as True for issued invoices and False for received
                ' ones.
                SqlCmd.Parameters.AddWithValue("@cliente", Not FatturaPassivaTrattata) 'Se passivo è Cli, se attivo è For
                Dim ds As New DataSet
                Dim da As New OleDbDataAdapter(SqlCmd)

                da.Fill(ds, "SelectCF")

                Dim IDCF As Long = 0
                SqlCmd = New OleDbCommand
                SqlCmd.Connection = connessioneDB
                SqlCmd.CommandType = CommandType.Text
                If ds.Tables("SelectCF").Rows.Count > 0 Then
                    ' An existing counterparty with the same VAT code, flag and name fragment is
                    ' reused; the highest ID wins.
                    IDCF = ds.Tables("SelectCF").Rows(0).Item("ID cf") 'Prelevo ID CF 
                Else
                    'Determinezione ID Provincia
                    SQLstring = "SELECT top 1 IDProv FROM ProvinceTab
                                WHERE (((ProvinceTab.Sigla)=@Sigla));"
                    Dim ComandoProv As New OleDbCommand(SQLstring, connessioneDB)
                    ComandoProv.Parameters.AddWithValue("@Sigla", IIf(FatturaPassivaTrattata, Provincia, ProvinciaCC))
                    ' With no matching province code ExecuteScalar returns Nothing, which
                    ' Convert.ToInt64 turns into 0.
                    Dim Provid As Long = Convert.ToInt64(ComandoProv.ExecuteScalar)
                    Dim culture As New System.Globalization.CultureInfo("en-US")
                    If Provid > 0 Then
                    Else
                        Provid = 0
                    End If

                    'Se il fornitore non è presente lo inserisco e prelevo l'ID
                    AppoDenominazione = IIf(FatturaPassivaTrattata, Denominazione, DenominazioneCC)
                    ' Text fields have single quotes doubled because they are placed straight into
                    ' the statement; the registration date uses an en-US date literal.
                    SqlCmd.CommandText = "INSERT INTO [clienti e fornitori] ( RifIdSgl, denominazione, indirizzo, cap, comune, picf, cliente, UsaValuta, UsaLingua, Utente, [RifCli/For], Attivo, CodFis, RifTC, DataRegCli)
                                VALUES (" & Provid & ", '" & AppoDenominazione.Replace("'", "''") & "', '" & IIf(FatturaPassivaTrattata, Indirizzo, IndirizzoCC).Replace("'", "''") & "', 
                                    @CAP, '" & IIf(FatturaPassivaTrattata, Comune, ComuneCC).Replace("'", "''") & "', @piva, @CliFor, 1, 1, 0, 0, False, '', 0, #" & Date.Now.ToString(culture) & "# )"
                    ' OleDb binds parameters by position, so they are added in the order of the
                    ' placeholders: @CAP, @piva, @CliFor.
                    SqlCmd.Parameters.Clear()
                    SqlCmd.Parameters.AddWithValue("@CAP", IIf(FatturaPassivaTrattata, CAP, CAPCC))
                    SqlCmd.Parameters.AddWithValue("@piva", IIf(FatturaPassivaTrattata, PartitaIva, PartitaIvaCC))
                    SqlCmd.Parameters.AddWithValue("@CliFor", IIf(FatturaPassivaTrattata, False, True))

                    SqlCmd.ExecuteNonQuery()
                    'DATO CHE SCRITTURA ANDATA A BUON FINE, VERIFICO L'ID RIFERIMENTO CLIENTE E FORNITORE
                    SqlCmd.CommandText = "SELECT @@IDENTITY;"
                    IDCF = SqlCmd.ExecuteScalar() ''Prelevo ID CF 
                End If
                Dim Culture1 As New System.Globalization.CultureInfo("en-US")


                ' An acceptance date before 1 January 2010, including the unset default, is
                ' treated as missing, so the row is inserted without DataConsegna. UIDPec 0 marks
                ' rows that did not come from mail.
                If DataAccoglienza < #1/1/2010# Then
                    'Inserimento Record in Tabella EFatt

                    SqlCmd.CommandText = "INSERT INTO EFatt 
                                        (UIDPec, PercorsoXML, DataFat, NumFat, TD, TotFat, RifIDCFEF, Esportata, Stato)
                                         VALUES (0, @PercorsoXML, #" & DataFatt.ToString("d", Culture1) & "#, @NumFat, @TD,
                                         @TotFat, " & IDCF & ", @Esportata, @Stato)"
                Else
                    'Inserimento Record in Tabella EFatt

                    SqlCmd.CommandText = "INSERT INTO EFatt 
                                        (UIDPec, PercorsoXML, DataConsegna, DataFat, NumFat, TD, TotFat, RifIDCFEF, Esportata, Stato)
                                         VALUES (0, @PercorsoXML, #" & DataAccoglienza.ToString("d", Culture1) & "#
                             , #" & DataFatt.ToString("d", Culture1) & "#, @NumFat, @TD,
                                         @TotFat, " & IDCF & ", @Esportata, @Stato)"
                End If
                'Parametri di Comando SQL  
                SqlCmd.Parameters.Clear()
                SqlCmd.Parameters.AddWithValue("@PercorsoXML", PercorsoCompletoFile)
                SqlCmd.Parameters.AddWithValue("@NumFat", NumFat)
                SqlCmd.Parameters.AddWithValue("@TD", TD)
                ' Parsed with the invariant culture, so "1234.50" reads as 1234.5 whatever the
                ' PC's decimal separator.
                SqlCmd.Parameters.AddWithValue("@TotFat", Decimal.Parse(TotFat, System.Globalization.CultureInfo.InvariantCulture))
                SqlCmd.Parameters.AddWithValue("@Esportata", False)
                ' Received invoices start at Stato 0 and issued ones at 100.
                SqlCmd.Parameters.AddWithValue("@Stato", IIf(FatturaPassivaTrattata, 0, 100))
                SqlCmd.ExecuteNonQuery()
                connessioneDB.Close()

                'COPIA FILE SU PERCORSO STABILITO
                If Not Directory.Exists(Path.GetDirectoryName(PercorsoCompletoFile)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(PercorsoCompletoFile))
                End If
                ' Copies the original, the signed file when there was one, over any file already
                ' at the archive path.
                File.Copy(NomeFileConPercorso & IIf(FileP7M, ".p7m", ""), PercorsoCompletoFile, True)


            Else
                ' Unsupported format: OK falls through to cleanup and returns True; Cancel deletes
                ' the decoded copy and returns False.
                If MsgBox("Fattura non corretta: " & NomeFileConPercorso, MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    If FileP7M Then
                        File.Delete(NomeFileConPercorso)
                    End If
                    Return False
                End If
            End If
            ' The decoded XML was needed only for reading; the archive keeps the signed file.
            If FileP7M Then
                File.Delete(NomeFileConPercorso)
            End If
            Risposta = True
        Else
            Risposta = True
        End If
        Return Risposta
    End Function

    ''' <summary>
    ''' Saves each attachment of a message into the scratch folder and passes the invoice and notice
    ''' files to SalvaXML. Zip attachments are unpacked first. It returns False as soon as SalvaXML
    ''' does, after removing the scratch folder.
    ''' </summary>
    Public Function SfogliaAllegati(connessioneDB As OleDbConnection, email As MimeMessage, percorso As String, anno As String, UID As Long, DataConsegna As Date, piva As String, Stato As Integer)
        For Each attachment As MimeEntity In email.Attachments
            Dim attached As MimePart = attachment

            ' GetFileName drops any folder part of the declared attachment name, so the file is
            ' written inside the scratch folder.
            Dim filename As String = Path.GetFileName(attachment.ContentDisposition.FileName)
            Dim percorsoCompleto As String = ""
            ' Creo la directory temporanea in cui salvare il file allegato
            Dim percorsoFileAllegato As String = System.IO.Path.GetTempPath() & "RTFE\"

            ' The scratch folder is wiped for every attachment, so files from the previous
            ' attachment are never processed twice.
            If System.IO.Directory.Exists(percorsoFileAllegato) Then
                System.IO.Directory.Delete(percorsoFileAllegato, True)
            End If

            ' Crea la cartella temporanea se non esiste
            If Not System.IO.Directory.Exists(percorsoFileAllegato) Then
                Directory.CreateDirectory(percorsoFileAllegato)
            End If
            percorsoCompleto = percorsoFileAllegato & filename
            ' A zip is decoded to disk and extracted beside itself. Only the top-level files are
            ' scanned; the zip itself fails the extension test, and only names classified as
            ' FATTURA are saved.
            If System.IO.Path.GetExtension(filename).ToLower() = ".zip" Then


                Using stream As FileStream = System.IO.File.Create(percorsoCompleto)
                    Using writer As New BinaryWriter(stream)
                        attached.Content.DecodeTo(writer.BaseStream)
                    End Using
                End Using


                ' Estrai lo zip nella cartella temporanea
                System.IO.Compression.ZipFile.ExtractToDirectory(percorsoCompleto, percorsoFileAllegato)
                ' Tratta i singoli files
                For Each fileEstratto In Directory.GetFiles(percorsoFileAllegato)
                    If VerificaSoloNomiFileFatture(Path.GetFileName(fileEstratto)) = "FATTURA" Then
                        If Not SalvaXML(connessioneDB, fileEstratto, percorso, anno, UID, DataConsegna, piva, Stato) Then
                            ' Rimuovi la cartella temporanea al termine
                            System.IO.Directory.Delete(percorsoFileAllegato, True)
                            Return False
                        End If


                    End If
                Next

                ' Rimuovi la cartella temporanea al termine
                System.IO.Directory.Delete(percorsoFileAllegato, True)
            Else ' File singolo

                ' Processa il file singolo (chiamata a una funzione)
                Using stream As FileStream = File.Create(percorsoCompleto)
                    Using writer As StreamWriter = New StreamWriter(stream, New UTF8Encoding(False))
                        ' The transfer encoding is removed and the raw file bytes are written to
                        ' the scratch file.
                        attached.Content.DecodeTo(stream)

                    End Using
                End Using


                ' Routing by file name: invoices keep the caller's Stato, notices are passed with
                ' 200 so SalvaXML files them under Notifiche and updates the matching invoice;
                ' metadata and rejected names are ignored.
                Select Case VerificaSoloNomiFileFatture(Path.GetFileName(percorsoCompleto))
                    Case "FATTURA"
                        If Not SalvaXML(connessioneDB, percorsoCompleto, percorso, anno, UID, DataConsegna, piva, Stato) Then
                            ' Rimuovi la cartella temporanea al termine
                            System.IO.Directory.Delete(percorsoFileAllegato, True)
                            Return False
                        End If
                    Case "NOTIFICA"
                        If Not SalvaXML(connessioneDB, percorsoCompleto, percorso, anno, UID, DataConsegna, piva, 200) Then
                            ' Rimuovi la cartella temporanea al termine
                            System.IO.Directory.Delete(percorsoFileAllegato, True)
                            Return False
                        End If

                End Select


                ' Rimuovi la cartella temporanea dopo aver processato tutti i file
                System.IO.Directory.Delete(percorsoFileAllegato, True)

            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Archives one invoice or notice and records it. Stato picks the subfolder (1 Ricevute, 100
    ''' Inviate, 200 Notifiche; any other value leaves the file in the archive root). A copy already
    ''' under Ricevute\Contabilizzate is preferred, a new copy is made only when neither exists, and
    ''' an existing EFatt row with the same name is updated rather than duplicated.
    ''' </summary>
    Public Function SalvaXML(connessioneDB As OleDbConnection, NomeFile As String, percorso As String, anno As String, UID As Long, DataConsegna As Date, piva As String, Stato As Integer) As Boolean
        Dim Directory As String = ""
        Select Case Stato
            Case 1
                Directory = anno & "\Ricevute"
            Case 100
                Directory = anno & "\Inviate"
            Case 200
                Directory = anno & "\Notifiche"
        End Select

        'Preparazione ed eventuale creazione di percorsi e file temporaneo
        Dim NomeCompletoFile As String = Path.GetFileName(NomeFile)
        Dim DirectoryCompleto As String = percorso & "\FattureElettroniche\" & Directory

        If Not System.IO.Directory.Exists(DirectoryCompleto) Then
            System.IO.Directory.CreateDirectory(DirectoryCompleto)
        End If

        Dim PercorsoCompletoFile As String = percorso & "\FattureElettroniche\" & Directory & "\" & NomeCompletoFile


        'Verifica effettiva esistenza del file e del database
        'RTFE 1.8.0.0 Aggiunto controllo se il Database deve essere aggiornato (Fatture lette prima del caricamento in Database)
        Dim Esiste As Boolean = False

        ' Esiste and Contabilizzata together decide whether to copy. The Contabilizzata check
        ' always looks under Ricevute, whatever Stato is.
        If File.Exists(PercorsoCompletoFile) Then Esiste = True
        Dim Contabilizzata = False

        If File.Exists(percorso & "\FattureElettroniche\" & anno & "\Ricevute\Contabilizzate\" & NomeCompletoFile) Then
            Contabilizzata = True
            PercorsoCompletoFile = percorso & "\FattureElettroniche\" & anno & "\Ricevute\Contabilizzate\" & NomeCompletoFile
        End If


        'Se il file non è ancora presente lo salvo
        If Not Contabilizzata And Not Esiste Then
            'SALVO FATTURA
            File.Copy(NomeFile, PercorsoCompletoFile)

        End If
        'Se File p7m DECODIFICA File
        Dim FileP7M As Boolean = False
        ' The unsigned XML is written beside the archived .p7m and read from there. For Stato 200
        ' it stays on disk, because the notice branch returns before the cleanup at the end.
        If Path.GetExtension(PercorsoCompletoFile).ToLower() = ".p7m" Then
            DecodificaFileP7m(PercorsoCompletoFile)
            PercorsoCompletoFile = PercorsoCompletoFile.Substring(0, Len(PercorsoCompletoFile) - 4)
            FileP7M = True
            ' A signed file that could not be decoded has been reported: the next attachment follows.
            If Not File.Exists(PercorsoCompletoFile) Then Return True
        End If
        If Stato = 200 Then 'Notifica
            GestioneNotifica(PercorsoCompletoFile, connessioneDB)
            Return True
        Else
            Dim FatturaXML As XmlDocument = New XmlDocument()

            ' A load failure is not caught here, so it propagates to SfogliaAllegati and the
            ' download loop.
            FatturaXML.Load(PercorsoCompletoFile) 'Carica Fattura

            'VERIFICHE GENERICHE FATTURE
            'Tento la ricostruzione della fattura solo se versione corretta
            Dim FormatoTrasmissione = LeggiValoreElemento(FatturaXML, "FormatoTrasmissione")
            ' Other FormatoTrasmissione codes only show a message and return True, so downloading
            ' continues.
            If FormatoTrasmissione = "FPR12" Or FormatoTrasmissione = "FPA12" Then
                'LETTURA DATI PER RICERCA ESISTENZA CF

                Dim TD = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/TipoDocumento")
                ' For issued documents the counterparty is the customer, except for the listed
                ' TipoDocumento codes, where the supplier side is read instead. Example: Stato 100
                ' with TD01 reads CessionarioCommittente, with TD17 it reads CedentePrestatore.
                Dim DocumentoNC As Boolean = False
                Select Case TD
                    Case "TD16", "TD17", "TD18", "TD19", "TD20", "TD21", "TD22", "TD23", "TD27"
                        DocumentoNC = True
                End Select

                Dim TipoTrattamento As String = "CedentePrestatore"


                If Stato = 100 And Not DocumentoNC Then
                    TipoTrattamento = "CessionarioCommittente"
                End If

                Dim Denominazione As String = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/DatiAnagrafici/Anagrafica/Denominazione")
                If Denominazione = "" Then
                    Denominazione = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/DatiAnagrafici/Anagrafica/Cognome") & " " & LeggiValoreElemento(FatturaXML, TipoTrattamento & "/DatiAnagrafici/Anagrafica/Nome")
                End If
                Dim Indirizzo = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/Sede/Indirizzo")
                Dim CAP = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/Sede/CAP")
                Dim Comune = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/Sede/Comune")
                Dim Provincia = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/Sede/Provincia")
                Dim Nazione = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/Sede/Nazione")
                Dim IVAPaese = LeggiValoreElemento(FatturaXML, TipoTrattamento & "/DatiAnagrafici/IdFiscaleIVA/IdPaese")
                Dim PartitaIva = Trim(LeggiValoreElemento(FatturaXML, TipoTrattamento & "/DatiAnagrafici/IdFiscaleIVA/IdCodice"))
                'VERIFICHE E SALVATAGGIO FATTURE
                'AGGIUNTA RECORD

                Dim DataFatt = Date.ParseExact(LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/Data").Substring(0, 10), "yyyy-MM-dd", Nothing) 'Data fattura
                Dim NumFat = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/Numero")
                Dim TotFat = LeggiValoreElemento(FatturaXML, "DatiGenerali/DatiGeneraliDocumento/ImportoTotaleDocumento")
                ' A missing total is stored as 0 so the Decimal.Parse below does not fail on an
                ' empty string.
                If TotFat = "" Then
                    TotFat = "0"
                End If
                Dim PartitaIvaCC = Trim(LeggiValoreElemento(FatturaXML, "CessionarioCommittente/DatiAnagrafici/IdFiscaleIVA/IdCodice"))

                ' Received files are recorded only when the customer's VAT code equals piva.
                ' Issued files (100) are always recorded, and for Stato 200 this branch is never
                ' reached.
                If (PartitaIvaCC = piva And Stato < 2) Or (Stato = 100) Then
                    'Aggiungo/Verifico la presenza del fornitore nel Database
                    Dim SqlCmd As New OleDbCommand
                    If connessioneDB.State <> ConnectionState.Open Then
                        connessioneDB.Open()
                    End If
                    SqlCmd.Connection = connessioneDB
                    SqlCmd.CommandType = CommandType.Text


                    Dim SQLstring As String = "SELECT DISTINCT TOP 1 [clienti e fornitori].[ID cf] FROM [clienti e fornitori] WHERE ((([clienti e fornitori].picf) = @picf) And (([clienti e fornitori].cliente) = @CliFor)) AND [clienti e fornitori].denominazione Like @denominazione ORDER BY [clienti e fornitori].[ID cf] DESC"
                    SqlCmd.CommandText = SQLstring
                    SqlCmd.Parameters.Clear()

                    SqlCmd.Parameters.AddWithValue("@picf", PartitaIva)
                    ' Parameters are added in placeholder order (@picf, @CliFor, @denominazione),
                    ' because OleDb ignores the names. Issued documents search clients (True) and
                    ' received ones search suppliers.
                    SqlCmd.Parameters.AddWithValue("@CliFor", IIf(Stato = 100, True, False))
                    SqlCmd.Parameters.AddWithValue("@denominazione", "%" & Left(Denominazione, 10) & "%")
                    Dim ds As New DataSet
                    Dim da As New OleDbDataAdapter(SqlCmd)

                    da.Fill(ds, "SelectFornitore")

                    Dim IDCF As Long = 0
                    ' A fresh command keeps the lookup's parameters out of the insert that may
                    ' follow.
                    SqlCmd = New OleDbCommand
                    SqlCmd.Connection = connessioneDB
                    SqlCmd.CommandType = CommandType.Text
                    If ds.Tables("SelectFornitore").Rows.Count > 0 Then
                        IDCF = ds.Tables("SelectFornitore").Rows(0).Item("ID cf") 'Prelevo ID CF 
                    Else

                        'Determinezione ID Provincia
                        Dim SQLProv As String = "SELECT top 1 IDProv FROM ProvinceTab
                                WHERE (((ProvinceTab.Sigla)=@Sigla));"
                        Dim ComandoProv As New OleDbCommand(SQLProv, connessioneDB)
                        ComandoProv.Parameters.AddWithValue("@Sigla", Provincia)
                        ' A province code not found in ProvinceTab gives 0 through
                        ' Convert.ToInt64(Nothing).
                        Dim Provid As Long = Convert.ToInt64(ComandoProv.ExecuteScalar)
                        Dim culture As New System.Globalization.CultureInfo("en-US")
                        If Provid > 0 Then
                        Else
                            Provid = 0
                        End If

                        'Se il fornitore non è presente lo inserisco e prelevo l'ID
                        SqlCmd.CommandText = "INSERT INTO [clienti e fornitori] ( RifIdSgl, denominazione, indirizzo, cap, comune, picf, cliente, UsaValuta, UsaLingua, Utente, [RifCli/For], Attivo, CodFis, RifTC, DataRegCli)
                                VALUES (" & Provid & ", '" & Denominazione.Replace("'", "''") & "', '" & Left(Indirizzo, 50).Replace("'", "''") & "', 
                                    @CAP, '" & Comune.Replace("'", "''") & "', @picf, @CliFor, 1, 1, 0, 0, True, '', 0, #" & Date.Now.ToString(culture) & "# )"
                        ' Added in the order the placeholders appear in the INSERT text: @CAP,
                        ' @picf, @CliFor.
                        SqlCmd.Parameters.AddWithValue("@CAP", CAP)
                        SqlCmd.Parameters.AddWithValue("@picf", PartitaIva)
                        SqlCmd.Parameters.AddWithValue("@CliFor", IIf(Stato = 100, True, False))
                        SqlCmd.ExecuteNonQuery()
                        'DATO CHE SCRITTURA ANDATA A BUON FINE, VERIFICO L'ID RIFERIMENTO CLIENTE E FORNITORE
                        SqlCmd.CommandText = "SELECT @@IDENTITY;"
                        IDCF = SqlCmd.ExecuteScalar() ''Prelevo ID CF 
                    End If

                    'VERIFICO SE IL FILE è GIA' PRESENTE IN DATABASE, IN CASO CONTRARIO LO INSERISCO IN TUTTI GLI ALTRI CASI CONTROLLO ED EVENTUALE MODIFICA PERCORSO

                    SQLstring = "SELECT IDEF FROM EFatt WHERE PercorsoXML LIKE @NomeFile;"
                    Dim Comando As New OleDbCommand(SQLstring, connessioneDB)
                    Comando.Parameters.AddWithValue("@NomeFile", "%" & NomeCompletoFile & "%")
                    ' No match gives 0 through Convert.ToInt64(Nothing), which selects the INSERT.
                    Dim IDXML As Long = Convert.ToInt64(Comando.ExecuteScalar)
                    Dim Culture1 As New System.Globalization.CultureInfo("en-US")
                    ' The stored path points back to the signed .p7m when there was one, and to
                    ' the Contabilizzata folder when the file lives there.
                    Dim PercorsoCompletoFileDB As String = IIf(FileP7M, PercorsoCompletoFile & ".p7m", PercorsoCompletoFile)

                    If Contabilizzata Then PercorsoCompletoFileDB = percorso & "\FattureElettroniche\" & anno & "\Ricevute\Contabilizzate\" & Path.GetFileName(PercorsoCompletoFileDB)

                    SqlCmd.Parameters.Clear()
                    If IDXML > 0 Then
                        ' In the UPDATE the placeholders run @PercorsoXML, @NumFat, @TD, @TotFat,
                        ' matching the order in which the parameters are added below.
                        SqlCmd.CommandText = "UPDATE EFatt SET UIDPEc = " & UID & ",     PercorsoXML = @PercorsoXML,     DataFat = #" & DataFatt.ToString("d", Culture1) & "#,     DataConsegna = #" & DataConsegna.ToString("d", Culture1) & "#,     NumFat = @NumFat,     TD = @TD,     TotFat = @TotFat,     RifIDCFEF = " & IDCF & ",     Stato = " & Stato & " WHERE IDEF = " & IDXML
                        SqlCmd.Parameters.AddWithValue("@PercorsoXML", PercorsoCompletoFileDB)
                    Else
                        'Inserimento Record in Tabella EFatt
                        SqlCmd.CommandText = "INSERT INTO EFatt 
                                        (UIDPec, PercorsoXML, DataFat, DataConsegna, NumFat, TD, TotFat, RifIDCFEF, Esportata, Stato)
                                         VALUES (" & UID & ", @PercorsoXML, #" & DataFatt.ToString("d", Culture1) & "#, #" & DataConsegna.ToString("d", Culture1) & "#, @NumFat, @TD,
                                         @TotFat, " & IDCF & ", @Esportata, " & Stato & ")"
                        SqlCmd.Parameters.AddWithValue("@PercorsoXML", IIf(FileP7M, PercorsoCompletoFile & ".p7m", PercorsoCompletoFile))
                    End If

                    'Parametri di Comando SQL  
                    SqlCmd.Parameters.AddWithValue("@NumFat", NumFat)
                    SqlCmd.Parameters.AddWithValue("@TD", TD)
                    SqlCmd.Parameters.AddWithValue("@TotFat", Decimal.Parse(TotFat, System.Globalization.CultureInfo.InvariantCulture))
                    SqlCmd.Parameters.AddWithValue("@Esportata", False)
                    SqlCmd.ExecuteNonQuery()
                    connessioneDB.Close()
                Else
                    ' OK continues with the next file; Cancel returns False and stops the download
                    ' loop.
                    If MsgBox("Fattura : " & NomeFile & "non destinata alla Azienda in uso." & vbCrLf &
                              "Destinata a: " & Denominazione & " c.f./P.Iva: " & PartitaIvaCC &
                              "Premere OK per prossima Fattura, Annulla per interrompere l'operazione", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        Return False
                    End If

                End If

            Else
                MsgBox("Fattura non corretta: " & NomeFile)
            End If
            ' Removes the decoded XML; the signed archive copy stays.
            If FileP7M Then
                File.Delete(PercorsoCompletoFile)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Updates the Stato of the issued invoice that a notice refers to. The invoice file name is
    ''' read from the notice's NomeFile element, and the notice type from the two characters before
    ''' the last underscore of the notice's own path.
    ''' </summary>
    Public Sub GestioneNotifica(NomeFileConPercorso As String, connessioneDB As OleDbConnection)
        Dim allegatoXml As New XmlDocument()
        allegatoXml.Load(NomeFileConPercorso)
        Dim NomeFile = LeggiValoreElemento(allegatoXml, "NomeFile")
        Dim StatoNotifica As Integer
        ' Example: "...\IT01234567890_00001_RC_001.xml" gives "RC", so StatoNotifica is 102. Any
        ' other code leaves StatoNotifica at 0, and 0 is what gets written.
        Dim TipoNotifica = NomeFileConPercorso.Substring(NomeFileConPercorso.LastIndexOf("_") - 2, 2)

        Select Case TipoNotifica

            Case "RC" 'File Ricevuta fattura
                StatoNotifica = 102
            Case "NS" 'Notifica scarto
                StatoNotifica = 110
            Case "MC" 'Mancata consegna
                StatoNotifica = 120
        End Select

        Dim SqlCmd As New OleDbCommand
        If connessioneDB.State <> ConnectionState.Open Then
            connessioneDB.Open()
        End If
        SqlCmd.Connection = connessioneDB
        SqlCmd.CommandType = CommandType.Text
        'Verifica Ultima PEC inviata
        Dim SQLstringUltPec As String = "SELECT DISTINCT TOP 1 UIDPec From EFatt WHERE PercorsoXML Like @NomeFileUltPec AND Stato = 100 ORDER BY UIDPec"
        SqlCmd.CommandText = "UPDATE EFatt 
                        SET Stato =  " & StatoNotifica & " 
                        WHERE PercorsoXML Like @NomeFile 
                        AND (UIDPec = (" & SQLstringUltPec & "));"
        ' Both parameters carry the same pattern and are added in the order their placeholders
        ' appear: outer WHERE first, then the subquery.
        SqlCmd.Parameters.AddWithValue("@NomeFile", "%" & NomeFile & "%")
        SqlCmd.Parameters.AddWithValue("@NomeFileUltPec", "%" & NomeFile & "%")
        SqlCmd.ExecuteNonQuery()
        connessioneDB.Close()
    End Sub

    ''' <summary>
    ''' Classifies a file name as FATTURA, NOTIFICA, METADATO or SCARTO from its extension and the
    ''' two characters before its last underscore. Example: "IT01234567890_00001_RC_001.xml" is
    ''' NOTIFICA, and "IT01234567890_00001.xml" (tail "_00001.xml", 10 characters) is FATTURA.
    ''' </summary>
    Public Function VerificaSoloNomiFileFatture(NomeFile As String) As String

        If Not (Path.GetExtension(NomeFile).ToLower() = ".xml" Or Path.GetExtension(NomeFile).ToLower() = ".p7m") Then
            Return "SCARTO"
        End If

        ' Also covers names with no underscore at all (-1), and keeps the Substring below from
        ' starting before position 0.
        If NomeFile.LastIndexOf("_") < 2 Then
            Return "SCARTO"
        End If

        Dim NomeFileTrattato As String = NomeFile.Substring(NomeFile.LastIndexOf("_") - 2, 2)

        If NomeFileTrattato = "RC" Or NomeFileTrattato = "NS" Or NomeFileTrattato = "MC" Then
            Return "NOTIFICA"

        ElseIf NomeFileTrattato = "MT" Then 'Metadato

            Return "METADATO"

        ElseIf NomeFile.Length - NomeFile.LastIndexOf("_") > 10 And NomeFile.Length - NomeFile.LastIndexOf("_") > 14 Then
            Return "SCARTO"
        Else
            Console.WriteLine(NomeFile)
            Return "FATTURA"
        End If
    End Function

    ''' <summary>
    ''' Looks up the path with "//" anywhere in the document and returns the text of the first node
    ''' found in document order. A missing node or an XPath error both give an empty string, so
    ''' callers cannot tell them apart.
    ''' </summary>
    Public Function LeggiValoreElemento(ByVal documentoXml As XmlDocument, ByVal nomeElemento As String) As String
        Dim nodoElemento As XmlNode = Nothing
        Try

            nodoElemento = documentoXml.SelectSingleNode(String.Format("//{0}", nomeElemento))

        Catch ex As Exception
        End Try

        If nodoElemento IsNot Nothing Then
            Return nodoElemento.InnerText
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns the first body part whose media type is "message", the embedded original that
    ''' carries the invoice; with none the function returns Nothing.
    ''' </summary>
    Public Function TrovaEML(message As MimeMessage) As MessagePart
        For Each part In message.BodyParts
            If part.ContentType.MediaType = "message" Then
                Return part

            End If
        Next
    End Function

    ''' <summary>
    ''' Extracts the content of a signed .p7m and writes it beside the file, with the last four
    ''' characters of the name removed. The text is first read as Base64, and raw bytes are used
    ''' when that fails. Only CryptographicException is caught and shown, in which case no output
    ''' file appears, and callers test for it with File.Exists.
    ''' </summary>
    Public Sub DecodificaFileP7m(FileDaDecodificare As String)
        Dim file7m() As Byte
        Try
            file7m = Convert.FromBase64String(File.ReadAllText(FileDaDecodificare))

        Catch ex As Exception
            file7m = File.ReadAllBytes(FileDaDecodificare)

        End Try

        ' Decodifica i dati dal file p7m
        Try

            Dim signedData As SignedCms = New SignedCms()
            signedData.Decode(file7m)

            ' Estrai il contenuto dei dati decodificati
            Dim DatiDecodificati As Byte() = signedData.ContentInfo.Content

            ' Salva il file decodificato senza l'estensione .p7m
            File.WriteAllBytes(FileDaDecodificare.Substring(0, Len(FileDaDecodificare) - 4), DatiDecodificati)
        Catch ex As System.Security.Cryptography.CryptographicException
            MsgBox("Errore decodifica file firmato p7m" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Connects, prints the server's authentication mechanisms, identity, ACL, quota and threading
    ''' support to the console, and returns a usage string only when a storage quota is reported;
    ''' otherwise it returns Nothing. Connection and login errors propagate to the caller.
    ''' </summary>
    Public Function Capabilities() As String
        Using client As New ImapClient()

            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)


            ' The mechanisms are read after Connect and before Authenticate, which is when the
            ' server advertises them.
            Dim methods As String = String.Join(", ", client.AuthenticationMechanisms)

            Console.WriteLine("The IMAP server supports the following SASL authentication mechanisms: {0}", methods)


            client.Authenticate(Username, Password)


            If client.Capabilities.HasFlag(ImapCapabilities.Id) Then
                Dim properties As New ImapImplementation() With {
            .Name = "MailKit",
            .Version = "1.0"
        }


                ' Sends a client name and version and prints whatever identity properties the
                ' server returns.
                Dim serverImplementation As ImapImplementation = client.Identify(properties)

                Console.WriteLine("Server implementation details:")

                For Each kvp In serverImplementation.Properties
                    Console.WriteLine("  {0} = {1}", kvp.Key, kvp.Value)
                Next
            End If


            If client.Capabilities.HasFlag(ImapCapabilities.Acl) Then
                Console.WriteLine("The IMAP server supports Access Control Lists.")
                Console.WriteLine("The IMAP server supports the following access rights: {0}", client.Rights)

                Console.WriteLine("The Inbox has the following access controls:")

                Dim acl As AccessControlList = client.Inbox.GetAccessControlList()

                For Each ctrl As AccessControl In acl
                    Console.WriteLine("  {0} = {1}", ctrl.Name, ctrl.Rights)
                Next

                Dim rights As AccessRights = client.Inbox.GetMyAccessRights()

                Console.WriteLine("Your current rights for the Inbox folder are: {0}", rights)
            End If

            If client.Capabilities.HasFlag(ImapCapabilities.Quota) Then
                Console.WriteLine("The IMAP server supports quotas.")

                Console.WriteLine("The current quota for the Inbox is:")

                Dim quota As FolderQuota = client.Inbox.GetQuota()

                If quota.StorageLimit.HasValue Then
                    Console.WriteLine("  Limited by storage space. Using {0} out of {1} bytes.", quota.CurrentStorageSize.Value, quota.StorageLimit.Value)
                    ' Returning here leaves the Using block, so the threading checks below are
                    ' skipped.
                    Return "  Utilizzati: " & quota.CurrentStorageSize.Value & " su " & quota.StorageLimit.Value & " bytes."
                ElseIf quota.MessageLimit.HasValue Then
                    Console.WriteLine("  Limited by the number of messages. Using {0} out of {1} bytes.", quota.CurrentMessageCount.Value, quota.MessageLimit.Value)
                End If

                Console.WriteLine("The quota root is: {0}", quota.QuotaRoot)
            End If


            If client.Capabilities.HasFlag(ImapCapabilities.Thread) Then
                If client.ThreadingAlgorithms.Contains(ThreadingAlgorithm.OrderedSubject) Then
                    Console.WriteLine("The IMAP server supports threading by subject.")
                End If

                If client.ThreadingAlgorithms.Contains(ThreadingAlgorithm.References) Then
                    Console.WriteLine("The IMAP server supports threading by references.")
                End If
            End If


            client.Disconnect(True)
        End Using

    End Function

    ''' <summary>
    ''' Prints the personal, shared and other namespaces, then the direct subfolders of the first
    ''' personal namespace; indexing item 0 throws if the server reports none.
    ''' </summary>
    Public Sub ShowNamespacesByUniqueId()
        Using client As New ImapClient()
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)

            client.Authenticate(Username, Password)


            Console.WriteLine("Personal namespaces:")

            For Each ns As FolderNamespace In client.PersonalNamespaces
                Dim Testo As String = $"* ""{ns.Path}"" ""{ns.DirectorySeparator}"""
                Console.WriteLine(Testo)
            Next
            Console.WriteLine()
            Console.WriteLine("Shared namespaces:")
            For Each ns As FolderNamespace In client.SharedNamespaces
                Dim Testo As String = $"* ""{ns.Path}"" ""{ns.DirectorySeparator}"""
                Console.WriteLine(Testo)
            Next
            Console.WriteLine()
            Console.WriteLine("Other namespaces:")
            For Each ns As FolderNamespace In client.OtherNamespaces
                Dim Testo As String = $"* ""{ns.Path}"" ""{ns.DirectorySeparator}"""
                Console.WriteLine(Testo)
            Next
            Console.WriteLine()


            Dim personalNamespace As IMailFolder = client.GetFolder(client.PersonalNamespaces(0))

            Dim subfolders As IList(Of IMailFolder) = personalNamespace.GetSubfolders(False)

            Console.WriteLine("The list of folders that are direct children of the first personmal namespace:")

            For Each folder As IMailFolder In subfolders

                Console.WriteLine($"* {folder.Name}")
            Next

            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Downloads every Inbox message, parsing each into a MimeMessage, and saves it as
    ''' &lt;uid&gt;.eml in the current working directory.
    ''' </summary>
    Public Sub DownloadMessagesByUniqueId()
        Using client As New ImapClient()
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)

            client.Authenticate(Username, Password)


            client.Inbox.Open(FolderAccess.ReadOnly)


            Dim uids As IList(Of UniqueId) = client.Inbox.Search(SearchQuery.All)

            For Each uid In uids

                Dim message = client.Inbox.GetMessage(uid)

                message.WriteTo($"{uid}.eml")

            Next


            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Same result as the UID version, but the raw message stream is copied to the file without
    ''' being parsed.
    ''' </summary>
    Public Sub DownloadMessagesStreamsByUniqueId()
        Using client As New ImapClient()
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)


            client.Authenticate(Username, Password)


            client.Inbox.Open(FolderAccess.ReadOnly)


            Dim uids As IList(Of UniqueId) = client.Inbox.Search(SearchQuery.All)

            For Each uid In uids


                Using stream As Stream = client.Inbox.GetStream(uid)

                    ' Create the file stream to save the message content.
                    Using output As FileStream = File.Create($"{uid}.eml")


                        stream.CopyTo(output)

                    End Using
                End Using

            Next


            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Works by sequence index 0..Count-1 rather than UID, so the file names follow the order at
    ''' the moment of the run.
    ''' </summary>
    Public Sub DownloadMessageByIndex()
        Using client As New ImapClient()
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)


            client.Authenticate(Username, Password)


            client.Inbox.Open(FolderAccess.ReadOnly)


            For i As Integer = 0 To client.Inbox.Count - 1

                Dim message = client.Inbox.GetMessage(i)


                message.WriteTo($"{i}.eml")

            Next


            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Index-based raw copy: each message stream goes straight to &lt;index&gt;.eml without
    ''' parsing.
    ''' </summary>
    Public Sub DownloadMessagesStreamsByIndex()
        Using client As New ImapClient()
            client.Connect(ServerIMAP, Porta_IMAP, SecureSocketOptions.SslOnConnect)


            client.Authenticate(Username, Password)


            client.Inbox.Open(FolderAccess.ReadOnly)


            For i As Integer = 0 To client.Inbox.Count - 1


                Using stream As Stream = client.Inbox.GetStream(i)

                    ' Create the file stream to save the message content.
                    Using output As FileStream = File.Create($"{i}.eml")


                        stream.CopyTo(output)

                    End Using
                End Using

            Next


            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Auto lets MailKit choose SSL or STARTTLS from the port. Only the negotiated TLS parameters
    ''' are printed; no login takes place.
    ''' </summary>
    Public Sub PrintSslConnectionInfo(host As String, port As Integer)
        Using client As New ImapClient()
            client.Connect(host, port, SecureSocketOptions.Auto)

            Console.WriteLine($"Negotiated the following SSL options with {host}:")
            Console.WriteLine($"        Protocol Version: {client.SslProtocol}")
            Console.WriteLine($"        Cipher Algorithm: {client.SslCipherAlgorithm}")
            Console.WriteLine($"         Cipher Strength: {client.SslCipherStrength}")
            Console.WriteLine($"          Hash Algorithm: {client.SslHashAlgorithm}")
            Console.WriteLine($"           Hash Strength: {client.SslHashStrength}")
            Console.WriteLine($"  Key-Exchange Algorithm: {client.SslKeyExchangeAlgorithm}")
            Console.WriteLine($"   Key-Exchange Strength: {client.SslKeyExchangeStrength}")

            client.Disconnect(True)
        End Using
    End Sub

    ''' <summary>
    ''' Returns SeNullo for Nothing or DBNull, and the value itself otherwise; SeNullo defaults to
    ''' an empty string.
    ''' </summary>
    Public Function Nz(Value As Object, Optional SeNullo As Object = "") As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return SeNullo
        Else
            Return Value
        End If
    End Function

End Module
