' Tests of both programs. Each job runs from the program's own start (its exe, run in a child process of
' Tests.exe so that a timer can answer its message boxes and press its buttons); the parent prepares the
' files and stand-ins, then checks what the job left behind. Closing line: "N passed, N failed".
Module Prove
    Dim Passati, Falliti As Integer
    Public ReadOnly Cartella As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Radice As String = Path.GetFullPath(Path.Combine(Cartella, "..", "..", "..", ".."))
    Public ReadOnly CartellaProve As String = Path.Combine(Path.GetTempPath(), "prove-" & Process.GetCurrentProcess().Id)
    Public Messaggi As New List(Of String)

    Function Main(args As String()) As Integer
        If args.Length > 0 AndAlso args(0) = "figlio" Then Return Figlio(args(1), args(2))
        Directory.CreateDirectory(CartellaProve)
        For Each Prova As MethodInfo In GetType(Prove).Assembly.GetTypes().SelectMany(Function(T) T.GetMethods()).Where(Function(M) M.Name.StartsWith("Prova" & If(args.Length > 0, args(0), "")))
            Try
                Prova.Invoke(Nothing, Nothing)
            Catch ex As Exception
                Verifica(Prova.Name, False, ex.ToString())
            End Try
        Next
        Console.WriteLine(Passati & " passed, " & Falliti & " failed")
        Return If(Falliti = 0, 0, 1)
    End Function

    Sub Verifica(Nome As String, Esito As Boolean, Optional Dettaglio As String = "")
        If Esito Then Passati += 1 Else Falliti += 1
        Console.WriteLine(If(Esito, "PASS ", "FAIL ") & Nome & If(Esito, "", " " & Dettaglio))
    End Sub

    ' The child: runs the program's exe with its own Main, while a timer answers every message box
    ' (logging its text) and calls Passo on each tick with the program's open main window.
    Function Figlio(Programma As String, Caso As String) As Integer
        Dim Orologio As New Timer With {.Interval = 150}
        Dim Fatto As New HashSet(Of Form)
        AddHandler Orologio.Tick,
            Sub()
                ' Mono drops the quit that closing the main window posts when it comes inside Application.DoEvents
                ' (LiveUpdate's progress handler), and posts any later one to the closed window; .NET posts it
                ' again. With no window left, the program has ended.
                If Application.OpenForms.Count = 0 Then Environment.Exit(0)
                For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If F.GetType().Name = "MessageBoxForm" AndAlso Fatto.Add(F) Then
                        Dim Testo As String = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
                        Messaggi.Add(Testo)
                        Console.WriteLine("MSG " & Testo.Replace(vbCr, " ").Replace(vbLf, " "))
                        Dim Pulsanti As Button() = F.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
                        Pulsanti.First(Function(B) B IsNot Nothing AndAlso B.DialogResult <> DialogResult.No).PerformClick()
                        Return
                    End If
                Next
                ' A file dialog (Mono's FileDialog+DialogForm): the file names of PROVE_FILE, then Open or Save.
                For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(A) A.GetType().Name = "DialogForm" AndAlso A.Visible).ToList()
                    Dim Dialogo As Object = F.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(C) GetType(CommonDialog).IsAssignableFrom(C.FieldType)).GetValue(F)
                    Dim Campo = Function(Nome As String) GetType(FileDialog).GetField(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialogo)
                    CType(Campo("fileNameComboBox"), ComboBox).Text = Environment.GetEnvironmentVariable("PROVE_FILE")
                    CType(Campo("openSaveButton"), Button).PerformClick()
                    Return
                Next
                If Application.OpenForms.Cast(Of Form).Any(Function(F) F.Modal AndAlso F.Name <> "Form2") Then Return
                Dim Finestra As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Visible AndAlso (F.Name = "Form1" OrElse F.Name = "Form2"))
                If Finestra IsNot Nothing Then Passo(Caso, Finestra)
            End Sub
        ' An exception the program leaves unhandled on its window's thread: logged, then the program ends, as Mono's own handling does.
        AddHandler Application.ThreadException, Sub(Origine, E)
                                                    Console.WriteLine("ERRORE " & E.Exception.ToString())
                                                    Application.Exit()
                                                End Sub
        Orologio.Start()
        Return AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(Cartella, Programma))
    End Function

    Dim Fase As Integer

    ' One step of a case; Fase counts the steps already taken.
    Sub Passo(Caso As String, F As Form)
        Select Case Caso
            Case "apri"
                Console.WriteLine("APERTA " & String.Join(",", F.Controls.Cast(Of Control).Select(Function(C) C.Name)))
                If F.Controls.ContainsKey("DataGridView1") Then Console.WriteLine("RIGHE " & CType(F.Controls("DataGridView1"), DataGridView).Rows.Count)
                F.Close()
            Case "importa"
                If Fase = 0 Then Clic(F, "PulsanteImporta") : Fase = 1
                If Messaggi.Any(Function(M) M.StartsWith("Importazione completata")) Then F.Close()
            Case "esporta"
                Dim Griglia As DataGridView = F.Controls("DataGridView1")
                If Fase = 0 Then Clic(F, "PulsanteEsporta") : Fase = 1
                If F.Name <> "Form2" Then
                    If Fase = 4 Then F.Close()
                ElseIf Fase = 1 Then
                    Console.WriteLine("MESI " & Griglia.Rows.Count)
                    Griglia.ClearSelection()
                    Clic(F, "PulsanteEsporta") : Fase = 2
                ElseIf Fase = 2 AndAlso Messaggi.Count > 0 Then
                    For Each Riga As DataGridViewRow In Griglia.Rows
                        Riga.Selected = True
                    Next
                    Clic(F, "PulsanteEsporta") : Fase = 3
                ElseIf Fase = 3 AndAlso Messaggi.Count > 1 Then
                    CType(F.Controls("MostraTutte"), CheckBox).Checked = True
                    Console.WriteLine("TUTTI " & Griglia.Rows.Count)
                    F.Close() : Fase = 4
                End If
            Case "avvia"
                If Fase = 0 Then CType(F.Controls("Avvia"), Button).PerformClick() : Fase = 1
                If Messaggi.Count > 0 Then F.Close()
            Case "scarica"
                If Fase = 0 Then CallByName(F, "Scarica", CallType.Method) : Fase = 1
                ' An older release is refused, or the download fails, and the window stays open: the user closes it.
                If Messaggi.Any(Function(M) M.Contains("versione meno recente") OrElse M.StartsWith("Errore")) Then F.Close()
            Case "annulla"
                Dim Barra As ProgressBar = F.Controls("ProgressBar1")
                If Fase = 0 Then CallByName(F, "Scarica", CallType.Method) : Fase = 1
                If Fase = 1 AndAlso Barra.Value > 0 Then CType(F.Controls("Annulla"), Button).PerformClick() : Fase = 2
                If Fase = 2 AndAlso Barra.Value = 0 Then Console.WriteLine("ANNULLATO") : F.Close()
            Case "ricevute", "inviate"
                If Fase = 1 Then Console.WriteLine("RIGHE " & CType(F.Controls("DataGridView1"), DataGridView).Rows.Count) : F.Close()
                If Fase = 0 Then Clic(F, If(Caso = "ricevute", "PulsanteRicevute", "PulsanteInviate")) : Fase = 1
            Case "metodi"
                ' The IMAP examples of ImapExamples, which no button calls: each download's .eml files are listed, then removed.
                Dim Esempi As Type = F.GetType().Assembly.GetType("RTFE.ImapExamples")
                For Each Metodo In {"ShowNamespacesByUniqueId", "DownloadMessagesByUniqueId", "DownloadMessagesStreamsByUniqueId", "DownloadMessageByIndex", "DownloadMessagesStreamsByIndex"}
                    Esempi.GetMethod(Metodo).Invoke(Nothing, Nothing)
                    Console.WriteLine(Metodo & " " & String.Join(",", Directory.GetFiles(".", "*.eml").Select(AddressOf Path.GetFileName).OrderBy(Function(N) N)))
                    Array.ForEach(Directory.GetFiles(".", "*.eml"), AddressOf File.Delete)
                Next
                Try
                    Esempi.GetMethod("PrintSslConnectionInfo").Invoke(Nothing, {"localhost", 9143})
                Catch ex As TargetInvocationException
                    ' Mono's SslStream (btls) leaves the hash unnamed, and its HashStrength throws.
                    Console.WriteLine("LIMITE TLS " & ex.InnerException.Message)
                End Try
                F.Close()
            Case "quota"
                If Fase = 1 Then Console.WriteLine("QUOTA " & F.Controls("LabelQuota").Text.Trim()) : F.Close()
                If Fase = 0 Then Clic(F, "PulsanteQuota") : Fase = 1
        End Select
    End Sub

    ' Presses a button from the message loop, so that the timer goes on answering the dialogs it opens. Mono keeps
    ' the exception of a BeginInvoke for EndInvoke: it goes to Application.ThreadException, as a real click's does.
    Sub Clic(F As Form, Pulsante As String)
        F.BeginInvoke(New Action(Sub()
                                     Try
                                         CType(F.Controls(Pulsante), Button).PerformClick()
                                     Catch ex As Exception
                                         Application.OnThreadException(ex)
                                     End Try
                                 End Sub))
    End Sub

    ' Runs one case in a child process with the given command line and environment; returns its output.
    Function Esegui(Programma As String, Caso As String, RigaComando As String, Optional Ambiente As Dictionary(Of String, String) = Nothing, Optional Da As String = Nothing) As String
        Dim Avvio As New ProcessStartInfo("mono", """" & Path.Combine(If(Da, Cartella), "Tests.exe") & """ figlio " & Programma & " " & Caso & " " & RigaComando) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = If(Da, CartellaProve)}
        Avvio.EnvironmentVariables("MONO_IOMAP") = "all"
        If Ambiente IsNot Nothing Then
            For Each Voce In Ambiente
                Avvio.EnvironmentVariables(Voce.Key) = Voce.Value
            Next
        End If
        Using P As Process = Process.Start(Avvio)
            Dim Uscita As Task(Of String) = P.StandardOutput.ReadToEndAsync()
            Dim Finito As Boolean = P.WaitForExit(90000)
            If Not Finito Then P.Kill()
            ' A child that hit an unhandled exception (its ERRORE line) or ran to the time limit fails its case.
            If Not Finito OrElse Uscita.Result.Contains("ERRORE ") Then Throw New Exception(If(Finito, "", "time limit: ") & Uscita.Result)
            Return Uscita.Result
        End Using
    End Function

    ' A SQLite file (the OleDb stand-in's form of an Access file) from a schema of the main code and some rows.
    Sub CreaDb(File As String, Schema As String, ParamArray Righe As String())
        Using Conn As New SqliteConnection("Data Source=" & File)
            Conn.Open()
            Using Cmd As New SqliteCommand(IO.File.ReadAllText(Path.Combine(Radice, Schema)) & String.Join(";", Righe), Conn)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Function Valore(File As String, Sql As String) As Object
        Using Conn As New SqliteConnection("Data Source=" & File)
            Conn.Open()
            Using Cmd As New SqliteCommand(Sql, Conn)
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
