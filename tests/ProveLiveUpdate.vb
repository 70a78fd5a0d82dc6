' LiveUpdate12.NET: L1-L4 from its own start, with the vendor's servers (stubs/VendorServer) reached through
' http_proxy and the Access runtime stand-in (stubs/MsAccess) found through the registry's App Paths.
Module ProveLiveUpdate
    ''' <summary>
    ''' Live adds one before each run, so the first server listens on 8191 and no two runs share a
    ''' port; 8189 is left to the fixed proxy of ProvaL2PaginaSenzaIpmika.
    ''' </summary>
    Dim Porta As Integer = 8190

    ' A folder with a copy of the program beside RT12.Mde (release RelRT), WelnolioRT.mdw and RTA12.MIK, a
    ' Ditte.Mdb of two companies, and a release folder whose RT12.mde carries release RelNuova.
    Function Prepara(Nome As String, RelRT As String, RelNuova As String) As String
        Dim D As String = Path.Combine(CartellaProve, Nome)
        Dim App As String = Path.Combine(D, "app")
        Directory.CreateDirectory(App)
        ' Esegui later runs Tests.exe from this copy (its Da argument), so the program's own
        ' folder is app, with RT12.Mde and the other data files beside it.
        For Each F As String In Directory.GetFiles(Cartella)
            File.Copy(F, Path.Combine(App, Path.GetFileName(F)))
        Next
        ' L4 expects these rows of the five tables, and IniTab's 'vecchio', to reappear in
        ' RT12.New after the update.
        CreaDb(Path.Combine(App, "RT12.Mde"), "001_LiveUpdate12NET/src/Schema/RT12.sql",
               "INSERT INTO IniTab VALUES (1, 'D1', 'T1', '" & RelRT & "', 'LINK', 'vecchio')",
               "INSERT INTO Launcher VALUES (1, 'Avvio')", "INSERT INTO InstalledPrinters VALUES (1, 'Stampante')",
               "INSERT INTO ModuliAggiunti VALUES (1, 'Modulo')", "INSERT INTO Margini_Rpt VALUES (1, 'Fattura', 1.5)",
               "INSERT INTO Pulsanti VALUES (1, 'Pulsante')")
        File.WriteAllText(Path.Combine(App, "WelnolioRT.mdw"), "")
        ' Only the text matters to the checks: 'vecchio' must turn up in RTA12.MOK once the
        ' release's RTA12.MIK has replaced this one.
        File.WriteAllText(Path.Combine(App, "RTA12.MIK"), "vecchio")
        Directory.CreateDirectory(Path.Combine(D, "ditte", "WELNOLIOInternetAGG"))
        CreaDb(Path.Combine(D, "ditte", "Ditte.Mdb"), "001_LiveUpdate12NET/src/Schema/Ditte.sql",
               "INSERT INTO Ditte (Denominazione, Città, Piva) VALUES ('Alfa Srl', 'Roma', '111')",
               "INSERT INTO Ditte (Denominazione, Città, Piva) VALUES ('Beta Spa', 'Milano', '222')")
        ' Each release folder gets its own RT12.mde and an Rtupdate12.mde whose text is the
        ' folder's name. L4 can then read back which one was installed: release/64bit when
        ' 32bit=Vero is left out of the command line.
        For Each Sotto As String In {"release", "release/64bit"}
            Directory.CreateDirectory(Path.Combine(D, Sotto))
            CreaDb(Path.Combine(D, Sotto, "RT12.mde"), "001_LiveUpdate12NET/src/Schema/RT12.sql",
                   "INSERT INTO IniTab VALUES (1, 'D2', 'T2', '" & RelNuova & "', 'NUOVO', 'nuovo')",
                   "INSERT INTO Launcher VALUES (9, '" & Sotto & "')")
            File.WriteAllText(Path.Combine(D, Sotto, "Rtupdate12.mde"), Sotto)
        Next
        ' Only the top release folder has an RTA12.MIK, with the text 'nuovo'.
        File.WriteAllText(Path.Combine(D, "release", "RTA12.MIK"), "nuovo")
        Dim Access As String = Path.Combine(D, "access")
        Directory.CreateDirectory(Access)
        File.Copy(Path.Combine(Cartella, "MsAccess.exe"), Path.Combine(Access, "MsAccess.exe"))
        Using Chiave = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE")
            Chiave.SetValue("Path", Access & "/")
        End Using
        Return D
    End Function

    ' Runs a case against a VendorServer of its own; returns the child's output.
    Function Live(D As String, Caso As String, RigaComando As String, Optional BytePerSecondo As Integer = 0) As String
        Porta += 1
        ' Arguments in the order VendorServer reads them: port, release folder, rows file and
        ' bytes per second. The rows file sits in the case's own folder.
        Dim Server As Process = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(Cartella, "VendorServer.exe"), Porta, Path.Combine(D, "release"), Path.Combine(D, "righe.txt"), BytePerSecondo})) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' A fixed pause to let the server start listening; nothing checks that it did.
        Threading.Thread.Sleep(1500)
        Try
            ' DITTE becomes the companies folder with a trailing '/', and http_proxy sends the
            ' program's web requests to this case's server.
            Return Esegui("LiveUpdate12.NET.exe", Caso, RigaComando.Replace("DITTE", Path.Combine(D, "ditte") & "/"), New Dictionary(Of String, String) From {{"http_proxy", "http://localhost:" & Porta}}, Path.Combine(D, "app"))
        Finally
            ' Killed in Finally, so a failed or timed-out case does not leave its server running.
            Server.Kill()
        End Try
    End Function

    ''' <summary>
    ''' The whole command line is passed as one quoted argument, with each setting written as
    ''' Name=value#Name. ProvaL3L4ScaricaEAggiorna drops the 32bit part and then expects the 64-bit
    ''' release.
    ''' </summary>
    Const Riga As String = """Lic=123#Lic RelRT=01/01/2026 10:00#RelRT PathDitte=DITTE#PathDitte 32bit=Vero#32bit"""

    Sub ProvaL1Avvio()
        Dim D As String = Prepara("l1", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        Dim Uscita As String = Live(D, "apri", Riga)
        Verifica("L1 the window opens with Avvia, Annulla, the progress bar and the picture", Uscita.Contains("APERTA") AndAlso {"Avvia", "Annulla", "ProgressBar1", "PictureBox1"}.All(Function(C) Uscita.Contains(C)), Uscita)
        Uscita = Live(D, "apri", """Lic=123#Lic PathDitte=/tmp/#PathDitte""")
        Verifica("L1 without RelRT: cannot proceed, and the window closes", Uscita.Contains("Non è possibile procedere con l'Aggiornamento Automatico da Internet.") AndAlso Not Uscita.Contains("APERTA"), Uscita)
    End Sub

    Sub ProvaL2Avvia()
        Dim D As String = Prepara("l2", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        Dim Uscita As String = Live(D, "avvia", Riga)
        ' righe.txt exists only once VendorServer has appended a row, so a missing file counts as
        ' zero rows.
        Dim Righe As String() = If(File.Exists(Path.Combine(D, "righe.txt")), File.ReadAllLines(Path.Combine(D, "righe.txt")), {})
        ' The Lic value 123 from Riga leads each row, followed by the company's Denominazione;
        ' VendorServer stores only rows containing *F*.
        Verifica("L2 both company rows reach Check.asp", Righe.Length = 2 AndAlso Righe(0).StartsWith("123*F*Alfa Srl*F*") AndAlso Righe(1).Contains("Beta Spa*F*"), String.Join("|", Righe))
        Verifica("L2 the licence server refuses: licence expired", Uscita.Contains("MSG La licenza annuale di WELNOLIO RealTime 12 è scaduta."), Uscita)
    End Sub

    Sub ProvaL2PaginaSenzaIpmika()
        Dim D As String = Prepara("l2b", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        ' A proxy that answers every page without <IPMIKA>.
        Dim Ascolto As New Net.HttpListener
        Ascolto.Prefixes.Add("http://localhost:8189/")
        Ascolto.Start()
        ' Only the first request is answered, since BeginGetContext is called once; the expected
        ' flow stops at the primary page.
        Ascolto.BeginGetContext(Sub(R)
                                    Dim Contesto = Ascolto.EndGetContext(R)
                                    Dim Corpo As Byte() = Text.Encoding.UTF8.GetBytes("<html>manutenzione</html>")
                                    Contesto.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
                                    Contesto.Response.Close()
                                End Sub, Nothing)
        ' No VendorServer runs here, so righe.txt can only be absent, and the check below relies
        ' on that.
        Dim Uscita As String = Esegui("LiveUpdate12.NET.exe", "avvia", Riga.Replace("DITTE", Path.Combine(D, "ditte") & "/"), New Dictionary(Of String, String) From {{"http_proxy", "http://localhost:8189"}}, Path.Combine(D, "app"))
        Ascolto.Stop()
        Verifica("L2 a primary page without <IPMIKA> stops the check", Uscita.Contains("MSG Interrogazione server primario non riuscita.") AndAlso Not File.Exists(Path.Combine(D, "righe.txt")), Uscita)
    End Sub

    Sub ProvaL3L4ScaricaEAggiorna()
        Dim D As String = Prepara("l3", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        ' At 20000 bytes per second VendorServer writes 2000-byte blocks every 100 ms, so the
        ' download advances over several steps rather than in one write.
        Dim Uscita As String = Live(D, "scarica", Riga.Replace(" 32bit=Vero#32bit", ""), 20000)
        Dim App As String = Path.Combine(D, "app")
        Dim Nuovo As String = Path.Combine(App, "RT12.New")
        Verifica("L3 the release is downloaded into WELNOLIOInternetAGG", File.Exists(Path.Combine(D, "ditte", "WELNOLIOInternetAGG", "RealTime12.ZIP")) AndAlso Uscita.Contains("MSG Prelievo dati ultimato."), Uscita)
        ' D2 comes from the release's IniTab row written by Prepara, while the app's own database
        ' holds D1.
        Verifica("L4 RT12.New is the 64-bit RT12.mde of the release", File.Exists(Nuovo) AndAlso Valore(Nuovo, "SELECT VersioneDATI FROM IniTab") = "D2", Uscita)
        ' The remaining checks all read RT12.New, so they are skipped when it is missing, and the
        ' failure above is the only one reported.
        If Not File.Exists(Nuovo) Then Return
        Verifica("L4 the IniTab settings are carried, LastLink is INIT",
                 Valore(Nuovo, "SELECT PathUltimoAggiornamento FROM IniTab") = "vecchio" AndAlso Valore(Nuovo, "SELECT LastLink FROM IniTab") = "INIT", Uscita)
        Verifica("L4 the rows of the five tables are carried",
                 Valore(Nuovo, "SELECT group_concat(Comando) FROM Launcher") = "Avvio" AndAlso Valore(Nuovo, "SELECT NomeStampante FROM InstalledPrinters") = "Stampante" AndAlso
                 Valore(Nuovo, "SELECT Modulo FROM ModuliAggiunti") = "Modulo" AndAlso Valore(Nuovo, "SELECT Margine FROM Margini_Rpt") = 1.5 AndAlso Valore(Nuovo, "SELECT Pulsante FROM Pulsanti") = "Pulsante")
        ' 'release/64bit' shows that the 64-bit folder's Rtupdate12 was taken, since the 32bit
        ' setting was dropped for this run.
        Verifica("L4 Rtupdate12 and RTA12.MIK are copied, the old MIK kept as RTA12.MOK",
                 File.ReadAllText(Path.Combine(App, "Rtupdate12.Mde")) = "release/64bit" AndAlso File.ReadAllText(Path.Combine(App, "RTA12.MIK")) = "nuovo" AndAlso File.ReadAllText(Path.Combine(App, "RTA12.MOK")) = "vecchio")
        Verifica("L4 PathUltimoAggiornamento is stored", Valore(Path.Combine(App, "RT12.Mde"), "SELECT PathUltimoAggiornamento FROM IniTab").ToString().EndsWith("RT12.Mde"))
        Dim Registro As String = Path.Combine(D, "access", "MsAccess.log")
        For Attesa As Integer = 1 To 50
            If File.Exists(Registro) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Verifica("L4 the Access runtime starts RTupdate12.mde with RTdir, and the window closes",
                 File.Exists(Registro) AndAlso File.ReadAllText(Registro).Contains("RTupdate12.mde /User Develop") AndAlso File.ReadAllText(Registro).Contains("#RTdir") AndAlso Uscita.Contains("MSG Aggiornamento effettuato con successo."), Uscita)
    End Sub

    Sub ProvaL4ReleaseMenoRecente()
        ' Here RelRT is later than RelNuova, so the release on the server is the older one.
        Dim D As String = Prepara("l4", "2026-03-01 10:00:00", "2026-02-01 10:00:00")
        Dim Uscita As String = Live(D, "scarica", Riga)
        Verifica("L4 an older release is refused and RT12.Mde is left as it was", Uscita.Contains("versione meno recente") AndAlso
                 Valore(Path.Combine(D, "app", "RT12.Mde"), "SELECT PathUltimoAggiornamento FROM IniTab") = "vecchio" AndAlso Not File.Exists(Path.Combine(D, "app", "RTA12.MOK")), Uscita)
    End Sub

    Sub ProvaL3L4Errori()
        Dim D As String = Prepara("l3c", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        ' With the release folder gone, VendorServer answers the zip request with 404, which must
        ' surface as an error message.
        Directory.Delete(Path.Combine(D, "release"), True)
        Dim Uscita As String = Live(D, "scarica", Riga)
        Verifica("L3 a failed download is reported and nothing is installed", Uscita.Contains("MSG Errore: ") AndAlso Not Uscita.Contains("Prelievo dati ultimato") AndAlso Not File.Exists(Path.Combine(D, "app", "RT12.New")), Uscita)
        D = Prepara("l4b", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        ' The app has no RTA12.MIK of its own, so there is nothing to keep as RTA12.MOK.
        File.Delete(Path.Combine(D, "app", "RTA12.MIK"))
        Uscita = Live(D, "scarica", Riga)
        Verifica("L4 with no RTA12.MIK of its own the update installs the release's", File.ReadAllText(Path.Combine(D, "app", "RTA12.MIK")) = "nuovo" AndAlso Uscita.Contains("MSG Aggiornamento effettuato con successo."), Uscita)
    End Sub

    Sub ProvaL3Annulla()
        Dim D As String = Prepara("l3b", "2026-01-01 10:00:00", "2026-02-01 10:00:00")
        ' At 2000 bytes per second the blocks are 200 bytes every 100 ms. The download is slow
        ' enough for the annulla case to press Annulla once the bar has moved past zero.
        Dim Uscita As String = Live(D, "annulla", Riga, 2000)
        Verifica("L3 Annulla cancels the download", Uscita.Contains("ANNULLATO") AndAlso Not Uscita.Contains("Prelievo dati ultimato") AndAlso Not File.Exists(Path.Combine(D, "app", "RT12.New")), Uscita)
    End Sub
End Module
