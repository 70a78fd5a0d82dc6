' STAND-IN for the vendor's web servers, on this machine only (reached through http_proxy).
' VendorServer.exe [port] [release folder] [rows file] [bytes per second]
'   /UPD_VENDOR12.Htm           the primary page: <IPMIKA> names this stand-in (localhost:port)
'   /welnolio/LiveUpdRT12/Check.asp   INIZIOTRASMISSIONE, each company row (appended to the rows file), FINETRASMISSIONE
'   /welnolio/LiveUpdRT12/LiveUpd.asp the licence server: it always refuses ("NON AUTORIZZATO")
'   /LURT12/RealTime12.zip      the release folder zipped (404 with no release folder); bytes per second (0 = no limit) stands for the line's speed
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text

Module VendorServer
    Dim Porta As Integer = 8099
    Dim CartellaRelease As String = "release"
    Dim FileRighe As String = "ditte-ricevute.txt"
    Dim BytePerSecondo As Integer = 0

    Sub Main(args As String())
        If args.Length > 0 Then Porta = CInt(args(0))
        If args.Length > 1 Then CartellaRelease = args(1)
        If args.Length > 2 Then FileRighe = args(2)
        If args.Length > 3 Then BytePerSecondo = CInt(args(3))
        Dim Ascolto As New HttpListener
        Ascolto.Prefixes.Add("http://*:" & Porta & "/")
        Ascolto.Start()
        Console.WriteLine("VendorServer on port " & Porta)
        While True
            Dim Contesto As HttpListenerContext = Ascolto.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Rispondi(Contesto))
        End While
    End Sub

    Sub Rispondi(Contesto As HttpListenerContext)
        Try
            Dim Percorso As String = Contesto.Request.Url.AbsolutePath.ToLower()
            Dim Info As String = Contesto.Request.QueryString("INFO")
            Dim Risposta As String = ""
            Console.WriteLine(Contesto.Request.RawUrl)
            If Percorso.EndsWith("/upd_vendor12.htm") Then
                Risposta = "<html><body><IPMIKA>localhost:" & Porta & "</IPMIKA><DOMINIO>localhost</DOMINIO>" &
                    "<URL>http://localhost:" & Porta & "/LURT12/</URL></body></html>"
            ElseIf Percorso.EndsWith("/check.asp") Then
                If Info = "INIZIOTRASMISSIONE" Then
                    Risposta = "VABENEINIZIO"
                ElseIf Info = "FINETRASMISSIONE" Then
                    Risposta = "VABENEFINE"
                ElseIf Info IsNot Nothing AndAlso Info.Contains("*F*") Then
                    SyncLock FileRighe
                        File.AppendAllText(FileRighe, Info & Environment.NewLine)
                    End SyncLock
                    Risposta = "VABENESCRITTURA"
                End If
            ElseIf Percorso.EndsWith("/liveupd.asp") Then
                Risposta = "NON AUTORIZZATO"
            ElseIf Percorso.EndsWith("/realtime12.zip") AndAlso Directory.Exists(CartellaRelease) Then
                Dim Zip As String = Path.GetTempFileName()
                File.Delete(Zip)
                ZipFile.CreateFromDirectory(CartellaRelease, Zip)
                Dim Dati As Byte() = File.ReadAllBytes(Zip)
                File.Delete(Zip)
                Contesto.Response.ContentType = "application/zip"
                Contesto.Response.ContentLength64 = Dati.Length
                Dim Blocco As Integer = If(BytePerSecondo > 0, Math.Max(1, BytePerSecondo \ 10), Dati.Length)
                For Inizio As Integer = 0 To Dati.Length - 1 Step Blocco
                    Contesto.Response.OutputStream.Write(Dati, Inizio, Math.Min(Blocco, Dati.Length - Inizio))
                    If BytePerSecondo > 0 Then Threading.Thread.Sleep(100)
                Next
                Contesto.Response.Close()
                Return
            Else
                Contesto.Response.StatusCode = 404
            End If
            Dim Corpo As Byte() = Encoding.UTF8.GetBytes(Risposta)
            Contesto.Response.ContentType = "text/html"
            Contesto.Response.OutputStream.Write(Corpo, 0, Corpo.Length)
            Contesto.Response.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
End Module
