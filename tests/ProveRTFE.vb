' RTFE: R1-R7 from its own start, on the database and data folder that tests/app.config names
' (/tmp/prove-rtfe), with the Windows Explorer stand-in (stubs/Explorer) first on PATH, as the README starts it, and the PEC mailbox of stubs/dovecot.
Module ProveRTFE
    Const Dati As String = "/tmp/prove-rtfe"
    Const NostraPIVA As String = "01234567890"

    ''' <summary>
    ''' Removes the data folder and rebuilds it, so each case starts from a fresh database. CreaDb
    ''' gets the database path, the schema script and the given INSERT statements; with no arguments
    ''' it gets only the schema.
    ''' </summary>
    Sub PreparaDati(ParamArray Righe As String())
        ' The recursive delete also removes invoice files that an earlier case filed under
        ' FattureElettroniche, so a later File.Exists check cannot pass because of leftovers.
        If Directory.Exists(Dati) Then Directory.Delete(Dati, True)
        Directory.CreateDirectory(Dati)
        CreaDb(Path.Combine(Dati, "Dati.mdb"), "002_RTFE/src/Schema/Dati.sql", Righe)
    End Sub

    ' A FatturaPA 1.2 invoice from Cedente to Cessionario (FPR12, or FPA12 for a public administration).
    Function Fattura(Cartella As String, Nome As String, Cedente As String, Cessionario As String, Numero As String, Data As String, Optional Formato As String = "FPR12") As String
        ' CreateDirectory builds every missing level and does nothing if the folder exists, so
        ' callers can pass nested folders such as zip/annidata.
        Directory.CreateDirectory(Cartella)
        ' The VAT number is also the party's name ("Ditta" plus the number), so each distinct
        ' number gives a distinct party for the program to register.
        Dim Parte = Function(Ruolo As String, Piva As String) "<" & Ruolo & "><DatiAnagrafici><IdFiscaleIVA><IdPaese>IT</IdPaese><IdCodice>" & Piva &
            "</IdCodice></IdFiscaleIVA><Anagrafica><Denominazione>Ditta " & Piva & "</Denominazione></Anagrafica></DatiAnagrafici><Sede><Indirizzo>Via Roma 1</Indirizzo><CAP>00100</CAP><Comune>Roma</Comune><Provincia>RM</Provincia><Nazione>IT</Nazione></Sede></" & Ruolo & ">"
        ' Formato goes into both the versione attribute and FormatoTrasmissione. Data and Numero
        ' are inserted without escaping, so callers pass plain codes.
        Dim Testo As String = "<?xml version=""1.0"" encoding=""UTF-8""?><p:FatturaElettronica versione=""" & Formato & """ xmlns:p=""http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2""><FatturaElettronicaHeader>" &
            "<DatiTrasmissione><FormatoTrasmissione>" & Formato & "</FormatoTrasmissione></DatiTrasmissione>" & Parte("CedentePrestatore", Cedente) & Parte("CessionarioCommittente", Cessionario) &
            "</FatturaElettronicaHeader><FatturaElettronicaBody><DatiGenerali><DatiGeneraliDocumento><TipoDocumento>TD01</TipoDocumento><Data>" & Data & "</Data><Numero>" & Numero &
            "</Numero><ImportoTotaleDocumento>122.00</ImportoTotaleDocumento></DatiGeneraliDocumento></DatiGenerali></FatturaElettronicaBody></p:FatturaElettronica>"
        File.WriteAllText(Path.Combine(Cartella, Nome), Testo)
        ' The returned full path is what callers attach to mails or put into the chosen-file list.
        Return Path.Combine(Cartella, Nome)
    End Function

    ' Signs an invoice into a .p7m (CMS with the content inside), with a certificate made in the invoice's folder.
    Sub Firma(Xml As String, P7m As String)
        ' A new self-signed key and certificate are written as k.pem and c.pem beside the XML,
        ' overwriting any from an earlier call. -nodetach keeps the XML inside the DER output, so
        ' the .p7m alone carries the invoice. WaitForExit makes sure the .p7m exists before the
        ' caller uses it. The paths go into the command unquoted, so they must not contain spaces.
        Process.Start("bash", "-c ""cd " & Path.GetDirectoryName(Xml) & " && openssl req -x509 -newkey rsa:2048 -nodes -subj /CN=Firma -keyout k.pem -out c.pem 2>/dev/null && openssl cms -sign -binary -nodetach -outform DER -in " & Xml & " -signer c.pem -inkey k.pem -out " & P7m & """").WaitForExit()
    End Sub

    ' Number:Stato (or Number:Esportata) of every EFatt row, by number.
    Function Stati(Optional Esportata As Boolean = False) As String
        ' Relies on the ordered subquery to fix the concatenation order. For example, rows A1 with
        ' Stato 102 and B2 with Stato 110 give "A1:102,B2:110". The leading "" & forces the result
        ' to a String for comparison.
        Return "" & Valore(Path.Combine(Dati, "Dati.mdb"), "SELECT group_concat(NumFat || ':' || " & If(Esportata, "Esportata", "Stato") & ") FROM (SELECT * FROM EFatt ORDER BY NumFat)")
    End Function

    ''' <summary>
    ''' PROVE_FILE carries what the case should pick: quoted, space-separated paths for importa, or
    ''' the ZIP target for esporta. The Explorer folder goes first on PATH, so launching explorer
    ''' resolves there and writes the log checked in R5. LANG gives Italian UTF-8 messages, which
    ''' the checks compare, accents included.
    ''' </summary>
    Function RTFE(Caso As String, Optional FileScelti As String = "") As String
        Return Esegui("RTFE.exe", Caso, "", New Dictionary(Of String, String) From {{"PROVE_FILE", FileScelti}, {"LANG", "it_IT.UTF-8"}, {"PATH", Path.Combine(Radice, "stubs", "Explorer") & ":" & Environment.GetEnvironmentVariable("PATH")}})
    End Function

    Sub ProvaR1Avvio()
        ' The two rows have different states (1 and 100), so RIGHE 2 shows that the grid lists
        ' both regardless of state.
        PreparaDati("INSERT INTO EFatt (NumFat, Stato) VALUES ('1', 1)", "INSERT INTO EFatt (NumFat, Stato) VALUES ('2', 100)")
        Dim Uscita As String = RTFE("apri")
        Verifica("R1 the main window opens and lists the invoices of EFatt", Uscita.Contains("APERTA") AndAlso Uscita.Contains("RIGHE 2"), Uscita)
    End Sub

    Sub ProvaR4Importa()
        PreparaDati()
        Dim Da As String = Path.Combine(CartellaProve, "importa")
        ' We are the Cessionario here, so the check expects this file under Ricevute. In the next
        ' call we are the Cedente, so that file is expected under Inviate.
        Dim Ricevuta As String = Fattura(Da, "IT09876543210_00001.xml", "09876543210", NostraPIVA, "A1", "2026-01-15")
        Dim Emessa As String = Fattura(Da, "IT01234567890_00002.xml", NostraPIVA, "05555555555", "B2", "2026-02-10")
        ' A signed invoice (.p7m, CMS with the content inside) and a ZIP with a nested folder.
        Dim Firmata As String = Fattura(Path.Combine(Da, "p7m"), "IT07777777777_00003.xml", "07777777777", NostraPIVA, "C3", "2026-02-11")
        Firma(Firmata, Da & "/IT07777777777_00003.xml.p7m")
        Fattura(Path.Combine(Da, "zip", "annidata"), "IT06666666666_00004.xml", "06666666666", NostraPIVA, "D4", "2026-02-12")
        ' The archive is built from the zip folder, so its single entry sits under annidata/ and
        ' the import must handle a nested path.
        IO.Compression.ZipFile.CreateFromDirectory(Path.Combine(Da, "zip"), Path.Combine(Da, "fatture.zip"))
        ' Each path is wrapped in double quotes and the paths are joined with spaces, as RTFE
        ' passes them through PROVE_FILE.
        Dim Scelti As String = String.Join(" ", {Ricevuta, Emessa, Da & "/IT07777777777_00003.xml.p7m", Da & "/fatture.zip"}.Select(Function(F) """" & F & """"))
        Dim Uscita As String = RTFE("importa", Scelti)
        Dim Db As String = Path.Combine(Dati, "Dati.mdb")
        ' The four expected counterparties are the three suppliers and the one customer. Our own
        ' VAT number is not among them.
        Verifica("R4 the XML, .p7m and .zip invoices chosen together are imported into EFatt and the folders, and the import completes",
                 Uscita.Contains("MSG Importazione completata con successo.") AndAlso "" & Valore(Db, "SELECT group_concat(NumFat) FROM (SELECT NumFat FROM EFatt ORDER BY NumFat)") = "A1,B2,C3,D4" AndAlso
                 File.Exists(Dati & "/FattureElettroniche/2026/Ricevute/IT09876543210_00001.xml") AndAlso File.Exists(Dati & "/FattureElettroniche/2026/Inviate/IT01234567890_00002.xml") AndAlso
                 Valore(Db, "SELECT count(*) FROM [clienti e fornitori]") = 4, Uscita)
        ' Neither party is our VAT number, so this invoice must be refused as not belonging to the
        ' company. Ricevuta is chosen again to hit the duplicate message. EFatt must stay at 4
        ' rows.
        Dim Altra As String = Fattura(Da, "IT03333333333_00005.xml", "03333333333", "04444444444", "E5", "2026-02-13")
        Uscita = RTFE("importa", """" & Altra & """ """ & Ricevuta & """")
        Verifica("R4 an invoice of another company and one already present each give their message and are not imported",
                 Uscita.Contains("non è inerente alla Azienda in uso") AndAlso Uscita.Contains("è già presente in archivio") AndAlso Valore(Db, "SELECT count(*) FROM EFatt") = 4, Uscita)
    End Sub

    Sub ProvaR5Esporta()
        Dim Da As String = Path.Combine(CartellaProve, "esporta")
        ' Both dates get a midnight time appended. Esportata 1 marks a row as already exported.
        Dim Riga = Function(Numero As String, Xml As String, Data As String, Stato As Integer, Esportata As Integer, Consegna As String) "INSERT INTO EFatt (NumFat, PercorsoXML, DataFat, DataConsegna, Stato, Esportata) VALUES ('" &
            Numero & "', '" & Xml & "', '" & Data & " 00:00:00', '" & Consegna & " 00:00:00', " & Stato & ", " & Esportata & ")"
        ' Every invoice made here comes from us to the same customer. The invoice date stays fixed
        ' while the row's own dates vary.
        Dim Emessa = Function(Cartella As String, Nome As String, Numero As String) Fattura(Cartella, Nome, NostraPIVA, "05555555555", Numero, "2026-01-15")
        ' Beside the months' invoices: a discarded one (Stato 110) and an exported one in January, a received one listed by
        ' its delivery month, and one whose file shares B2's name.
        PreparaDati(Riga("A1", Emessa(Da, "IT01234567890_00011.xml", "A1"), "2026-01-15", 100, 0, "2026-01-15"), Riga("B2", Emessa(Da, "IT01234567890_00012.xml", "B2"), "2026-02-15", 100, 0, "2026-02-15"),
                    Riga("C3", "/nessuno.xml", "2026-03-15", 100, 1, "2026-03-15"), Riga("D4", Emessa(Da, "IT01234567890_00013.xml", "D4"), "2026-01-16", 110, 0, "2026-01-16"),
                    Riga("E5", Emessa(Da, "IT01234567890_00014.xml", "E5"), "2026-01-17", 100, 1, "2026-01-17"), Riga("F6", Emessa(Da, "IT09876543210_00016.xml", "F6"), "2025-12-20", 1, 0, "2026-01-05"),
                    Riga("G7", Emessa(Da & "/altra", "IT01234567890_00012.xml", "G7"), "2026-02-16", 100, 0, "2026-02-16"))
        ' The ZIP path is passed as PROVE_FILE for the export to write to.
        Dim Zip As String = Path.Combine(Da, "FattureXML.zip")
        Dim Registro As String = Path.Combine(Radice, "stubs", "Explorer", "bin", "Debug", "net48", "explorer.log")
        ' The log is deleted first, so its presence afterwards shows that this run opened
        ' Explorer.
        If File.Exists(Registro) Then File.Delete(Registro)
        Dim Uscita As String = RTFE("esporta", Zip)
        ' Months still to export are January (A1, and F6 by its delivery month) and February (B2,
        ' G7), giving 2. Adding the exported March row C3 gives 3. D4 is discarded and E5 is
        ' already exported, so neither adds a month.
        Verifica("R5 the months still to export are listed; with Mostra tutte the exported one too", Uscita.Contains("MESI 2") AndAlso Uscita.Contains("TUTTI 3"), Uscita)
        Verifica("R5 with no row selected the export asks for one", Uscita.Contains("MSG E' necessario selezionare almeno un rigo!"), Uscita)
        ' A missing ZIP gives an empty list, so the check fails with its message instead of
        ' throwing.
        Dim Voci As String() = If(File.Exists(Zip), IO.Compression.ZipFile.OpenRead(Zip).Entries.Select(Function(E) E.FullName).OrderBy(Function(N) N).ToArray(), {})
        ' E5 (already exported) and D4 (Stato 110) are left out. G7's file has the same name as
        ' B2's, so the ZIP holds only one 00012 entry and G7 keeps Esportata 0. C3's path points
        ' nowhere, but C3 is already exported.
        Verifica("R5 the two months go into a ZIP with their XML files and FattureXML.csv, Esportata set",
                 String.Join(",", Voci) = "FattureXML.csv,IT01234567890_00011.xml,IT01234567890_00012.xml,IT09876543210_00016.xml" AndAlso Stati(True) = "A1:1,B2:1,C3:1,D4:0,E5:1,F6:1,G7:0", Uscita & String.Join(",", Voci))
        ' Gives the launched Explorer process time to write its log after RTFE returns.
        Threading.Thread.Sleep(1000)
        Verifica("R5 the folder of the ZIP is opened in Explorer", File.Exists(Registro) AndAlso File.ReadAllText(Registro).Contains(Da), Uscita)
    End Sub

    Sub ProvaR6Quota()
        PreparaDati()
        Dim Uscita As String = RTFE("quota")
        ' Any used byte count is accepted against the fixed limit of 10240.
        Verifica("R6 the window shows the mailbox's quota", Text.RegularExpressions.Regex.IsMatch(Uscita, "QUOTA Utilizzati: \d+ su 10240 bytes\."), Uscita)
    End Sub

    ' Empties a folder of the PEC mailbox (stubs/dovecot: the Inbox, or Sent) and appends the given mails to it.
    Sub Casella(Inviate As Boolean, ParamArray Posta As MimeMessage())
        Using Client As New MailKit.Net.Imap.ImapClient()
            ' Port 9993 with TLS from the first byte, which is how the local mail server is
            ' reached.
            Client.Connect("localhost", 9993, MailKit.Security.SecureSocketOptions.SslOnConnect)
            Client.Authenticate("fatture", "fatture")
            ' R3 fills Sent and the other cases fill the Inbox.
            Dim Cartella As IMailFolder = If(Inviate, Client.GetFolder(SpecialFolder.Sent), Client.Inbox)
            Cartella.Open(FolderAccess.ReadWrite)
            ' Every message is flagged Deleted and then expunged, so each case sees only its own
            ' mails. The step is skipped on an empty folder.
            If Cartella.Count > 0 Then Cartella.AddFlags(UniqueIdRange.All, MessageFlags.Deleted, True) : Cartella.Expunge()
            For Each Messaggio In Posta
                ' Messages are appended in argument order, so their UIDs and indexes follow that
                ' order, as R7's index check expects.
                Cartella.Append(Messaggio)
            Next
            ' Disconnect(True) logs out cleanly before the client is disposed.
            Client.Disconnect(True)
        End Using
    End Sub

    ' A mail with one file attached; a PEC from the SDI carries that mail as its postacert.eml.
    Function Mail(Da As String, A As String, Allegato As String, Optional Pec As Boolean = False) As MimeMessage
        ' The file name serves as both body text and subject.
        Dim Corpo As New BodyBuilder With {.TextBody = Path.GetFileName(Allegato)}
        Corpo.Attachments.Add(Allegato)
        Dim Messaggio As New MimeMessage()
        Messaggio.From.Add(MailboxAddress.Parse(Da))
        Messaggio.To.Add(MailboxAddress.Parse(A))
        Messaggio.Subject = Path.GetFileName(Allegato)
        Messaggio.Body = Corpo.ToMessageBody()
        ' Plain mails go back unwrapped; only SDI mails get the certified envelope.
        If Not Pec Then Return Messaggio
        Dim Busta As New BodyBuilder With {.TextBody = "Messaggio di posta certificata"}
        ' The original mail becomes an attached message named postacert.eml, which is where the
        ' program must look for the invoice or notification.
        Busta.Attachments.Add(New MessagePart With {.Message = Messaggio, .ContentDisposition = New ContentDisposition(ContentDisposition.Attachment) With {.FileName = "postacert.eml"}})
        Dim Certificata As New MimeMessage()
        Certificata.From.Add(MailboxAddress.Parse("posta-certificata@pec.fatturapa.it"))
        Certificata.To.Add(MailboxAddress.Parse("fatture@localhost"))
        Certificata.Subject = "POSTA CERTIFICATA: " & Messaggio.Subject
        Certificata.Body = Busta.ToMessageBody()
        Return Certificata
    End Function

    ' An SDI notification (RC, NS or MC) about one of our sent invoices.
    Function Notifica(Cartella As String, Tipo As String, Fattura As String) As String
        ' For example, the sent invoice IT01234567890_00011.xml with type RC gives
        ' IT01234567890_00011_RC_001.xml.
        Dim Nome As String = Path.Combine(Cartella, Path.GetFileNameWithoutExtension(Fattura) & "_" & Tipo & "_001.xml")
        ' NomeFile holds the sent invoice's file name, the same name that ends the PercorsoXML of
        ' a row in R2.
        File.WriteAllText(Nome, "<?xml version=""1.0"" encoding=""UTF-8""?><Notifica><IdentificativoSdI>1</IdentificativoSdI><NomeFile>" & Fattura & "</NomeFile></Notifica>")
        Return Nome
    End Function

    Sub ProvaR2Ricevute()
        Dim Da As String = Path.Combine(CartellaProve, "ricevute")
        ' Fetched invoices are filed by the current year, so the expected paths use it rather than
        ' the invoice dates.
        Dim Anno As String = Date.Now.Year
        ' Three sent invoices in Stato 100 wait for the RC, NS and MC notifications below.
        PreparaDati("INSERT INTO EFatt (UIDPec, NumFat, PercorsoXML, DataConsegna, Stato) VALUES (1, 'A1', '/x/IT01234567890_00011.xml', '2026-01-10 00:00:00', 100)",
                    "INSERT INTO EFatt (UIDPec, NumFat, PercorsoXML, DataConsegna, Stato) VALUES (2, 'B2', '/x/IT01234567890_00012.xml', '2026-01-10 00:00:00', 100)",
                    "INSERT INTO EFatt (UIDPec, NumFat, PercorsoXML, DataConsegna, Stato) VALUES (3, 'C3', '/x/IT01234567890_00013.xml', '2026-01-10 00:00:00', 100)")
        Dim Firmata As String = Fattura(Path.Combine(Da, "p7m"), "IT06666666666_00002.xml", "06666666666", NostraPIVA, "F2", "2026-02-11")
        Firma(Firmata, Da & "/IT06666666666_00002.xml.p7m")
        ' The content "rotto" is not CMS, so decoding it must fail with a message while the run
        ' goes on.
        File.WriteAllText(Da & "/IT04444444444_00003.xml.p7m", "rotto")
        Dim Sdi = Function(File As String) Mail("sdi01@pec.fatturapa.it", "fatture@localhost", File, True)
        ' Seven mails go to the Inbox. X9 comes from a non-SDI sender and must not be imported.
        ' F1's file is created directly in Ricevute/Contabilizzate of the data folder.
        Casella(False, Sdi(Notifica(Da, "RC", "IT01234567890_00011.xml")), Sdi(Notifica(Da, "NS", "IT01234567890_00012.xml")), Sdi(Notifica(Da, "MC", "IT01234567890_00013.xml")),
                Mail("altri@localhost", "fatture@localhost", Fattura(Da, "IT03333333333_00009.xml", "03333333333", NostraPIVA, "X9", "2026-02-01")),
                Sdi(Fattura(Dati & "/FattureElettroniche/" & Anno & "/Ricevute/Contabilizzate", "IT05555555555_00001.xml", "05555555555", NostraPIVA, "F1", "2026-02-10", "FPA12")), Sdi(Da & "/IT06666666666_00002.xml.p7m"), Sdi(Da & "/IT04444444444_00003.xml.p7m"))
        Dim Db As String = Path.Combine(Dati, "Dati.mdb")
        Dim Uscita As String = RTFE("ricevute")
        Dim Righe As String = Stati()
        ' Two suppliers are expected, those of F1 and F2. The signed invoice is filed with its
        ' .p7m name kept.
        Verifica("R2 the two invoices from the SDI (FPA12, FPR12 signed) are saved with their supplier (Stato 1), past a corrupt .p7m; the grid shows them",
                 Righe.Contains("F1:1,F2:1") AndAlso Uscita.Contains("RIGHE 5") AndAlso Valore(Db, "SELECT count(*) FROM [clienti e fornitori]") = 2 AndAlso Uscita.Contains("MSG Errore decodifica file firmato p7m") AndAlso
                 File.Exists(Dati & "/FattureElettroniche/" & Anno & "/Ricevute/IT06666666666_00002.xml.p7m"), Righe & Uscita)
        ' RC sets 102, NS sets 110 and MC sets 120. X9 is absent from the list.
        Verifica("R2 the RC, NS and MC notifications set their invoices to 102, 110 and 120", Righe = "A1:102,B2:110,C3:120,F1:1,F2:1", Righe)
        Uscita = RTFE("ricevute")
        ' The mailbox is unchanged, so a run that added anything would push the count past 5.
        Verifica("R2 a second run fetches nothing new", Uscita.Contains("RIGHE 5") AndAlso Valore(Db, "SELECT count(*) FROM EFatt") = 5, Uscita)
        ' A sent invoice older than the last received one: the mails since the last received before it (F1) are read again.
        Valore(Db, "UPDATE EFatt SET UIDPec = 1, DataConsegna = '2026-01-20 00:00:00' WHERE NumFat = 'F1'; UPDATE EFatt SET DataConsegna = '2026-02-05 00:00:00' WHERE NumFat = 'F2'; INSERT INTO EFatt (UIDPec, NumFat, DataConsegna, Stato) VALUES (9, 'S0', '2026-02-03 00:00:00', 100)")
        Uscita = RTFE("ricevute")
        ' After the rerun, F1 must have a UIDPec above 1. Its stored path is compared with one
        ' built with backslashes after the data folder.
        Verifica("R2 with the dates read month first, F1 (filed under Contabilizzate) is fetched again and keeps its path", Stati() = "A1:102,B2:110,C3:120,F1:1,F2:1,S0:100" AndAlso
                 Valore(Db, "SELECT UIDPec > 1 AND PercorsoXML = '" & Dati & "\FattureElettroniche\" & Anno & "\Ricevute\Contabilizzate\IT05555555555_00001.xml' FROM EFatt WHERE NumFat = 'F1'") = 1, Stati() & Uscita)
        ' dovecot looks at its passwd file at most once a second.
        File.WriteAllText("/tmp/dovecot/passwd", "fatture:{PLAIN}un'altra") : Threading.Thread.Sleep(1100)
        Try
            Uscita = RTFE("ricevute")
        Finally
            ' Esegui throws for a failed child: the mailbox gets its password back for the other cases all the same.
            File.WriteAllText("/tmp/dovecot/passwd", "fatture:{PLAIN}fatture") : Threading.Thread.Sleep(1100)
        End Try
        Verifica("R2 a wrong password gives the PEC error", Uscita.Contains("MSG Errore PEC: "), Uscita)
    End Sub

    Sub ProvaR3Inviate()
        Dim Da As String = Path.Combine(CartellaProve, "inviate")
        Dim Inviate As String = Dati & "/FattureElettroniche/" & Date.Now.Year & "/Inviate/"
        PreparaDati()
        ' These are plain mails from us to the SDI address, not certified envelopes.
        Dim Sdi = Function(Nome As String, Numero As String) Mail("fatture@localhost", "sdi01@pec.fatturapa.it", Fattura(Da, Nome, NostraPIVA, "05555555555", Numero, "2026-03-01"))
        ' The third mail goes to another recipient, so S3 must not be saved.
        Casella(True, Sdi("IT01234567890_00021.xml", "S1"), Sdi("IT01234567890_00022.xml", "S2"),
                Mail("fatture@localhost", "altri@localhost", Fattura(Da, "IT01234567890_00023.xml", NostraPIVA, "05555555555", "S3", "2026-03-01")))
        Dim Uscita As String = RTFE("inviate")
        Dim Righe As String = Stati()
        Verifica("R3 the invoices sent to the SDI are saved under Inviate with Stato 100 and the grid shows them",
                 Righe = "S1:100,S2:100" AndAlso Uscita.Contains("RIGHE 2") AndAlso File.Exists(Inviate & "IT01234567890_00021.xml") AndAlso File.Exists(Inviate & "IT01234567890_00022.xml"), Righe & Uscita)
    End Sub

    Sub ProvaR7Esempi()
        Dim Da As String = Path.Combine(CartellaProve, "esempi")
        PreparaDati()
        ' Two plain mails from a supplier, so the listings hold exactly indexes 0 and 1.
        Casella(False, Mail("altri@localhost", "fatture@localhost", Fattura(Da, "IT03333333333_00031.xml", "03333333333", NostraPIVA, "E1", "2026-03-01")),
                Mail("altri@localhost", "fatture@localhost", Fattura(Da, "IT03333333333_00032.xml", "03333333333", NostraPIVA, "E2", "2026-03-02")))
        Dim Uscita As String = RTFE("metodi")
        ' Each listing pattern is expected exactly twice in the output. The UID file names may be
        ' any numbers, but the index names must be 0.eml and 1.eml.
        Verifica("R7 the IMAP examples list the namespaces and folders, save the Inbox's messages by UID and by index, and print the TLS options",
                 Uscita.Contains("Personal namespaces:") AndAlso Uscita.Contains("* Sent") AndAlso
                 Text.RegularExpressions.Regex.Matches(Uscita, "ByUniqueId \d+\.eml,\d+\.eml").Count = 2 AndAlso Text.RegularExpressions.Regex.Matches(Uscita, "ByIndex 0\.eml,1\.eml").Count = 2 AndAlso
                 Uscita.Contains("Negotiated the following SSL options with localhost:") AndAlso Uscita.Contains("Protocol Version: Tls") AndAlso Uscita.Contains("Hash Algorithm: "), Uscita)
    End Sub
End Module
