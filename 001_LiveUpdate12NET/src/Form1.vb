' Updates the installed runtime databases from a package downloaded from a host, in two stages.
' Clicking Avvia finds the host from a primary page and runs a begin, data and end exchange that
' sends each row of Ditte.Mdb. It then asks whether the license is authorised and which release is
' published, and compares that release with the one passed on the command line. If the user
' confirms, Scarica downloads a zip into the download folder under PathDitte, and the completion
' handler passes control to GoUpdate. GoUpdate unzips the package, carries settings and tables
' from the installed database into the new copy, places auxiliary files and launches the runtime
' that finishes the update. Every step relies on the command-line values that Form1_Load reads
' first.
Imports System.Net
Imports System.Net.Http
Imports System.IO
Imports System.IO.Compression
Imports System.Data.OleDb
Imports System.ComponentModel
Public Class Form1
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whichever WebClient is assigned;
    ''' Scarica assigns a fresh instance each time and the handlers follow it.
    ''' </summary>
    Public WithEvents downloader As WebClient
    ''' <summary>
    ''' These four values come from the command line in Form1_Load: the license is sent to the host,
    ''' the release is compared with the published one, the path is used as a prefix joined directly
    ''' to folder and file names (so it needs its trailing separator), and the 32bit value chooses
    ''' which package folder supplies the databases.
    ''' </summary>
    Dim G_strLic As String = ""
    Dim G_strRelRT As String = ""
    Dim G_strPathDitte As String = ""
    Dim G_32bit As String = ""
    ''' <summary>
    ''' Set by the Annulla button and read only inside the progress handler, so a cancel request
    ''' takes effect at the next progress report, not at the click itself.
    ''' </summary>
    Dim AnnulaDownload As Boolean = False
    ''' <summary>
    ''' Starts the download without blocking; the result arrives through
    ''' downloader_DownloadFileCompleted, the only caller of GoUpdate. The target folder must
    ''' already exist, which Avvia_Click ensures by recreating it just before calling this.
    ''' </summary>
    Public Sub Scarica()
        Dim urlpath As String = "http://vendor.example/LURT12/RealTime12.zip"
        ProgressBar1.Visible = True
        Annulla.Enabled = True
        downloader = New WebClient
        ' The saved file name is the same path GoUpdate later unzips, so the two strings must stay
        ' in step.
        downloader.DownloadFileAsync(New Uri(urlpath), G_strPathDitte & "WELNOLIOInternetAGG\" & "RealTime12.ZIP")

    End Sub

    ''' <summary>
    ''' Runs when the asynchronous download ends in one of three ways: cancelled, failed or
    ''' finished. Only the finished case continues to GoUpdate, so a cancelled or failed download
    ''' leaves the installed files untouched.
    ''' </summary>
    Private Sub downloader_DownloadFileCompleted(ByVal sender As Object,
    ByVal e As AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        ' CancelAsync in the progress handler is what leads to this branch; the bar is reset
        ' without any message.
        If e.Cancelled Then
            ProgressBar1.Value = 0
            Exit Sub
        End If
        ' A failed download shows the exception message and the update is not attempted.
        If e.Error IsNot Nothing Then
            ProgressBar1.Value = 0
            Beep()
            MsgBox("Errore: " & e.Error.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' The bar is forced to 100 because the last progress report may show less; GoUpdate starts
        ' as soon as the user dismisses the message.
        ProgressBar1.Value = 100
        MsgBox("Prelievo dati ultimato.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "WELNOLIO Live Update")
        Cursor = Cursors.Default
        GoUpdate()
    End Sub

    ''' <summary>
    ''' Checks the cancel flag on each progress report. After CancelAsync the flag is cleared, so a
    ''' later download with a new WebClient is not cancelled at its first report.
    ''' </summary>
    Private Sub downloader_DownloadProgressChanged(ByVal sender As Object,
    ByVal e As DownloadProgressChangedEventArgs) Handles downloader.DownloadProgressChanged
        ' Lets pending UI messages, such as a click on Annulla, be handled before the flag is
        ' read.
        Application.DoEvents()
        If AnnulaDownload = True Then
            downloader.CancelAsync()
            Cursor = Cursors.Default
            Annulla.Enabled = False
            AnnulaDownload = False
        End If
        ' ProgressPercentage runs from 0 to 100, the same scale the completion handler uses when
        ' it sets 100.
        ProgressBar1.Value = e.ProgressPercentage

    End Sub

    ''' <summary>
    ''' Only raises the flag; the actual CancelAsync call happens in the progress handler.
    ''' </summary>
    Private Sub Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Annulla.Click
        AnnulaDownload = True

    End Sub
    ''' <summary>
    ''' Installs the downloaded package. It unzips it, copies the new database beside the executable
    ''' as RT12.New, opens both the installed RT12.Mde and RT12.New, refuses a downgrade, and
    ''' carries settings and five tables from the installed database into the new one. It then
    ''' copies optional auxiliary files, records the package path in the installed database and
    ''' starts the runtime that completes the update. A failure while reading any table shows a
    ''' message and ends the method.
    ''' </summary>
    Private Sub GoUpdate()
        ' ExtractToDirectory throws if a file in the archive already exists in the target;
        ' Avvia_Click deletes and recreates this folder before each download, so only the zip is
        ' there.
        ZipFile.ExtractToDirectory(G_strPathDitte & "WELNOLIOInternetAGG\" & "RealTime12.ZIP", _
            G_strPathDitte & "WELNOLIOInternetAGG\")
        Dim strSql_Aggiorn As String = ""
        ' strPath_RT is the folder of this executable, where the installed databases live;
        ' Path_ptr_RT12 is the unzipped package folder.
        Dim strPath_RT As String = Application.StartupPath & "\"
        Dim Path_ptr_RT12 As String = G_strPathDitte & "WELNOLIOInternetAGG\"
        Dim Password_RT As String = "YOUR_DB_"
        Password_RT &= "PASSWORD"
        Dim count As Integer = 1
        ' Any RT12.New left from an earlier run is removed so the copy starts from the package
        ' file.
        If My.Computer.FileSystem.FileExists(strPath_RT & "RT12.New") Then
            File.Delete(strPath_RT & "RT12.New")
        End If
        ' Only the exact text Vero picks the files at the package root; any other value, including
        ' an empty one, picks the 64bit subfolder.
        If G_32bit = "Vero" Then
            FileCopy(Path_ptr_RT12 & "RT12.mde", strPath_RT & "RT12.New")
        Else
            FileCopy(Path_ptr_RT12 & "64bit\" & "RT12.mde", strPath_RT & "RT12.New")
        End If
        ' Resets the copy's attributes, for example a read-only flag carried from the package, so
        ' the new database can be written below.
        System.IO.File.SetAttributes(strPath_RT & "RT12.New", FileAttribute.Normal)
        ' This connection targets the installed RT12.Mde; the one for RT12.New differs only in
        ' Data Source, and both use the same workgroup file, user and password.
        Dim MyConnectionODB_ptrRT As New Data.OleDb.OleDbConnection
        MyConnectionODB_ptrRT.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;" & _
            "Data Source=" & strPath_RT & "RT12.Mde;" & _
            "Password=" & Password_RT & ";Jet OLEDB:Engine Type=5;Jet OLEDB:Global Bulk Transactions=1;Provider=" & _
            """Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=" & strPath_RT & "WelnolioRT.mdw;Jet OLEDB:SFP=False;Extended Properties=;" & _
            "Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;" & _
            "Jet OLEDB:Compact Without Replica Repair=False;User ID=Develop;Jet OLEDB:Encrypt Database=False"
        MyConnectionODB_ptrRT.Open()
        ' Open myConnection & myCommand connections
        strSql_Aggiorn = "Select * FROM IniTab;"
        Dim IniTabCmd As New Data.OleDb.OleDbCommand()
        IniTabCmd.Connection = MyConnectionODB_ptrRT
        IniTabCmd.CommandType = CommandType.Text
        IniTabCmd.CommandText = strSql_Aggiorn
        Dim DtASet_Ptr As New DataSet
        Dim DtA_Ptr As New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "Ini")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        Dim MyConnectionODB_new As New Data.OleDb.OleDbConnection
        MyConnectionODB_new.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;" & _
            "Data Source=" & strPath_RT & "RT12.New;" & _
            "Password=" & Password_RT & ";Jet OLEDB:Engine Type=5;Jet OLEDB:Global Bulk Transactions=1;Provider=" & _
            """Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=" & strPath_RT & "WelnolioRT.mdw;Jet OLEDB:SFP=False;Extended Properties=;" & _
            "Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;" & _
            "Jet OLEDB:Compact Without Replica Repair=False;User ID=Develop;Jet OLEDB:Encrypt Database=False"
        MyConnectionODB_new.Open()
        ' Open myConnection & myCommand connections

        strSql_Aggiorn = "Select * FROM IniTab;"
        Dim IniTabCmd_new As New Data.OleDb.OleDbCommand()
        IniTabCmd_new.Connection = MyConnectionODB_new
        IniTabCmd_new.CommandType = CommandType.Text
        IniTabCmd_new.CommandText = strSql_Aggiorn
        Dim DtASet_ptr_new As New DataSet
        Dim DtA_ptr_new As New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "Ini")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        ' Downgrade guard: only row 0 of each IniTab is compared. When the installed ReleaseRT is
        ' greater, nothing has yet been written to either database; equal values pass.
        If DtASet_Ptr.Tables("Ini").Rows(0).Item("ReleaseRT") > DtASet_ptr_new.Tables("Ini").Rows(0).Item("ReleaseRT") Then
            Beep()
            MsgBox("Si sta tentando di aggiornare Welnolio RealTime con una versione meno recente: selezionare un altro RT12.Mde e riprovare.",
                   MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "WELNOLIO Live Update")
            MyConnectionODB_ptrRT.Close()
            MyConnectionODB_new.Close()
            Exit Sub
        End If
        ' One command on the new connection serves every update and insert below; its CommandText
        ' and Parameters are replaced before each execution.
        Dim Cmd_aggiornamento As New OleDb.OleDbCommand
        Cmd_aggiornamento.Connection = MyConnectionODB_new
        Cmd_aggiornamento.CommandType = CommandType.Text

        ' Copies each setting from the installed IniTab into the new one, except the key and the
        ' three version columns, which keep the package's values. The UPDATE has no WHERE clause,
        ' so every row of the new IniTab gets row 0's value. A column whose update throws is
        ' skipped without notice and keeps the package value.
        For Each Col As DataColumn In DtASet_Ptr.Tables("Ini").Columns
            If Col.ColumnName <> "ID" And Col.ColumnName <> "VersioneDATI" And Col.ColumnName <> "VersioneDITTE" And Col.ColumnName <> "ReleaseRT" Then
                ' The OleDb provider binds parameters by position, so clearing before each column
                ' keeps @1 as the first and only parameter.
                Cmd_aggiornamento.Parameters.Clear()
                Cmd_aggiornamento.CommandText = "UPDATE IniTab SET " & Col.ColumnName & " = @1"
                Cmd_aggiornamento.Parameters.AddWithValue("@1", DtASet_Ptr.Tables("Ini").Rows(0).Item(Col.ColumnName))
                ' A parameter whose Value is Nothing counts as not supplied to the provider, so it
                ' is replaced with DBNull.
                If Cmd_aggiornamento.Parameters(0).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(0).Value = DBNull.Value
                End If
                Try
                    Cmd_aggiornamento.ExecuteNonQuery()
                Catch ex As Exception
                End Try
            End If
        Next

        ' LastLink is then set to INIT in every row, whatever was copied into it.
        Cmd_aggiornamento.CommandText = "UPDATE IniTab SET LastLink = 'INIT'"
        Cmd_aggiornamento.ExecuteNonQuery()

        ' The new database's Launcher rows are cleared so the installed database's rows replace
        ' them wholesale instead of merging with them.
        Cmd_aggiornamento.CommandText = "DELETE Launcher.* FROM Launcher;"
        Cmd_aggiornamento.ExecuteNonQuery()
        ' The old data set, adapter and command are reused for the next table; Fill adds a table
        ' named Launcher alongside Ini.
        DtASet_Ptr.Dispose()
        DtA_Ptr.Dispose()
        IniTabCmd.CommandText = "SELECT * FROM Launcher;"
        DtA_Ptr = New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "Launcher")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        ' The same read runs on the new connection; only the installed database's rows are used to
        ' build the inserts.
        DtASet_ptr_new.Dispose()
        DtA_ptr_new.Dispose()
        IniTabCmd_new.CommandText = "SELECT * FROM Launcher;"
        DtA_ptr_new = New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "Launcher")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        ' Builds one positional INSERT for the whole table. With three columns the text becomes
        ' INSERT INTO Launcher VALUES (@1,@2,@3); and count ends at 4, so the inner loop binds
        ' items 0 to 2 of each row. No column names are listed, so both databases must have the
        ' same columns in the same order.
        count = 1
        strSql_Aggiorn = "INSERT INTO Launcher VALUES ("
        For Each Col As Object In DtASet_Ptr.Tables("Launcher").Columns
            strSql_Aggiorn = strSql_Aggiorn & IIf(count > 1, ",", "") & "@" & count
            count = count + 1
        Next
        strSql_Aggiorn = strSql_Aggiorn & ");"
        Cmd_aggiornamento.CommandText = strSql_Aggiorn
        ' Each source row is inserted on its own; a failing row shows its error and the loop goes
        ' on to the next, so the table can end up partly copied.
        For Each colRow As Object In DtASet_Ptr.Tables("Launcher").Rows
            Cmd_aggiornamento.Parameters.Clear()
            For i = 1 To count - 1
                Cmd_aggiornamento.Parameters.AddWithValue("@" & i, colRow.Item(i - 1))
                If Cmd_aggiornamento.Parameters(i - 1).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(i - 1).Value = DBNull.Value
                End If
            Next
            Try
                Cmd_aggiornamento.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            End Try
        Next
        ' InstalledPrinters follows the same clear, read and insert pattern as Launcher.
        Cmd_aggiornamento.CommandText = "DELETE InstalledPrinters.* FROM InstalledPrinters;"
        Cmd_aggiornamento.ExecuteNonQuery()
        DtASet_Ptr.Dispose()
        DtA_Ptr.Dispose()
        IniTabCmd.CommandText = "SELECT * FROM InstalledPrinters;"
        DtA_Ptr = New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "InstalledPrinters")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        DtASet_ptr_new.Dispose()
        DtA_ptr_new.Dispose()
        IniTabCmd_new.CommandText = "SELECT * FROM InstalledPrinters;"
        DtA_ptr_new = New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "InstalledPrinters")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        count = 1
        strSql_Aggiorn = "INSERT INTO InstalledPrinters VALUES ("
        For Each Col As Object In DtASet_Ptr.Tables("InstalledPrinters").Columns
            strSql_Aggiorn = strSql_Aggiorn & IIf(count > 1, ",", "") & "@" & count
            count = count + 1
        Next
        strSql_Aggiorn = strSql_Aggiorn & ");"
        Cmd_aggiornamento.CommandText = strSql_Aggiorn
        For Each colRow As Object In DtASet_Ptr.Tables("InstalledPrinters").Rows
            Cmd_aggiornamento.Parameters.Clear()
            For i = 1 To count - 1
                Cmd_aggiornamento.Parameters.AddWithValue("@" & i, colRow.Item(i - 1))
                If Cmd_aggiornamento.Parameters(i - 1).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(i - 1).Value = DBNull.Value
                End If
            Next
            Try
                Cmd_aggiornamento.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            End Try
        Next
        ' ModuliAggiunti follows the same clear, read and insert pattern.
        Cmd_aggiornamento.CommandText = "DELETE ModuliAggiunti.* FROM ModuliAggiunti;"
        Cmd_aggiornamento.ExecuteNonQuery()
        DtASet_Ptr.Dispose()
        DtA_Ptr.Dispose()
        IniTabCmd.CommandText = "SELECT * FROM ModuliAggiunti;"
        DtA_Ptr = New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "ModuliAggiunti")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        DtASet_ptr_new.Dispose()
        DtA_ptr_new.Dispose()
        IniTabCmd_new.CommandText = "SELECT * FROM ModuliAggiunti;"
        DtA_ptr_new = New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "ModuliAggiunti")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        count = 1
        strSql_Aggiorn = "INSERT INTO ModuliAggiunti VALUES ("
        For Each Col As Object In DtASet_Ptr.Tables("ModuliAggiunti").Columns
            strSql_Aggiorn = strSql_Aggiorn & IIf(count > 1, ",", "") & "@" & count
            count = count + 1
        Next
        strSql_Aggiorn = strSql_Aggiorn & ");"
        Cmd_aggiornamento.CommandText = strSql_Aggiorn
        For Each colRow As Object In DtASet_Ptr.Tables("ModuliAggiunti").Rows
            Cmd_aggiornamento.Parameters.Clear()
            For i = 1 To count - 1
                Cmd_aggiornamento.Parameters.AddWithValue("@" & i, colRow.Item(i - 1))
                If Cmd_aggiornamento.Parameters(i - 1).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(i - 1).Value = DBNull.Value
                End If
            Next
            Try
                Cmd_aggiornamento.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            End Try
        Next
        ' Margini_Rpt follows the same clear, read and insert pattern.
        Cmd_aggiornamento.CommandText = "DELETE Margini_Rpt.* FROM Margini_Rpt;"
        Cmd_aggiornamento.ExecuteNonQuery()
        DtASet_Ptr.Dispose()
        DtA_Ptr.Dispose()
        IniTabCmd.CommandText = "SELECT * FROM Margini_Rpt;"
        DtA_Ptr = New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "Margini_Rpt")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        DtASet_ptr_new.Dispose()
        DtA_ptr_new.Dispose()
        IniTabCmd_new.CommandText = "SELECT * FROM Margini_Rpt;"
        DtA_ptr_new = New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "Margini_Rpt")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        count = 1
        strSql_Aggiorn = "INSERT INTO Margini_Rpt VALUES ("
        For Each Col As Object In DtASet_Ptr.Tables("Margini_Rpt").Columns
            strSql_Aggiorn = strSql_Aggiorn & IIf(count > 1, ",", "") & "@" & count
            count = count + 1
        Next
        strSql_Aggiorn = strSql_Aggiorn & ");"
        Cmd_aggiornamento.CommandText = strSql_Aggiorn
        For Each colRow As Object In DtASet_Ptr.Tables("Margini_Rpt").Rows
            Cmd_aggiornamento.Parameters.Clear()
            For i = 1 To count - 1
                Cmd_aggiornamento.Parameters.AddWithValue("@" & i, colRow.Item(i - 1))
                If Cmd_aggiornamento.Parameters(i - 1).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(i - 1).Value = DBNull.Value
                End If
            Next
            Try
                Cmd_aggiornamento.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            End Try
        Next
        ' Pulsanti is the last table carried over; both connections are closed right after it.
        Cmd_aggiornamento.CommandText = "DELETE Pulsanti.* FROM Pulsanti;"
        Cmd_aggiornamento.ExecuteNonQuery()
        DtASet_Ptr.Dispose()
        DtA_Ptr.Dispose()
        IniTabCmd.CommandText = "SELECT * FROM Pulsanti;"
        DtA_Ptr = New OleDb.OleDbDataAdapter(IniTabCmd)
        Try
            DtA_Ptr.Fill(DtASet_Ptr, "Pulsanti")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        DtASet_ptr_new.Dispose()
        DtA_ptr_new.Dispose()
        IniTabCmd_new.CommandText = "SELECT * FROM Pulsanti;"
        DtA_ptr_new = New OleDb.OleDbDataAdapter(IniTabCmd_new)
        Try
            DtA_ptr_new.Fill(DtASet_ptr_new, "Pulsanti")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End Try
        count = 1
        strSql_Aggiorn = "INSERT INTO Pulsanti VALUES ("
        For Each Col As Object In DtASet_Ptr.Tables("Pulsanti").Columns
            strSql_Aggiorn = strSql_Aggiorn & IIf(count > 1, ",", "") & "@" & count
            count = count + 1
        Next
        strSql_Aggiorn = strSql_Aggiorn & ");"
        Cmd_aggiornamento.CommandText = strSql_Aggiorn
        For Each colRow As Object In DtASet_Ptr.Tables("Pulsanti").Rows
            Cmd_aggiornamento.Parameters.Clear()
            For i = 1 To count - 1
                Cmd_aggiornamento.Parameters.AddWithValue("@" & i, colRow.Item(i - 1))
                If Cmd_aggiornamento.Parameters(i - 1).Value Is Nothing Then
                    Cmd_aggiornamento.Parameters(i - 1).Value = DBNull.Value
                End If
            Next
            Try
                Cmd_aggiornamento.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            End Try
        Next
        MyConnectionODB_ptrRT.Close()
        MyConnectionODB_new.Close()
        ' Dir returns an empty string when nothing matches, so the update database is copied only
        ' when the package holds it at its root. Any existing copy beside the executable is
        ' deleted first, and the 32bit value again picks the root or 64bit source.
        If Dir(Path_ptr_RT12 & "Rtupdate12.mde") <> "" Then
            If Dir(strPath_RT & "Rtupdate12.Mde") <> "" Then
                File.Delete(strPath_RT & "Rtupdate12.Mde")
            End If
            If G_32bit = "Vero" Then
                FileCopy(Path_ptr_RT12 & "Rtupdate12.mde", strPath_RT & "Rtupdate12.Mde")
            Else
                FileCopy(Path_ptr_RT12 & "64bit\" & "Rtupdate12.mde", strPath_RT & "Rtupdate12.Mde")
            End If
        End If
        ' When the package carries RTA12.MIK, the installed one is kept as RTA12.MOK, removing any
        ' older .MOK first, before the package copy takes its place.
        If Dir(Path_ptr_RT12 & "RTA12.MIK") <> "" Then
            If Dir(strPath_RT & "RTA12.MOK") <> "" Then
                File.Delete(strPath_RT & "RTA12.MOK")
            End If
            If Dir(strPath_RT & "RTA12.MIK") <> "" Then
                FileCopy(strPath_RT & "RTA12.MIK", strPath_RT & "RTA12.MOK")
                File.Delete(strPath_RT & "RTA12.MIK")
            End If
            FileCopy(Path_ptr_RT12 & "RTA12.MIK", strPath_RT & "RTA12.MIK")
        End If
        Beep()
        MsgBox("Aggiornamento effettuato con successo." & ControlChars.NewLine & "Occorrerà attendere qualche istante, fino a quando la procedura riavvierà WELNOLIO RealTime 12." & ControlChars.NewLine & ControlChars.NewLine & "Premere «OK» per procedere con l'ultima fase.", MsgBoxStyle.Information, "WELNOLIO AUTO-AGGIORNAMENTO")
        ' Reopens the installed database only to record where the package database lies;
        ' PathUltimoAggiornamento is set in every row of IniTab.
        MyConnectionODB_ptrRT.Open()
        Dim cmd As New OleDb.OleDbCommand
        With cmd
            .Connection = MyConnectionODB_ptrRT
            .CommandType = CommandType.Text
            .CommandText = "UPDATE IniTab SET PathUltimoAggiornamento = @1;"
            .Parameters.AddWithValue("@1", Path_ptr_RT12 & "RT12.Mde")
            .ExecuteNonQuery()
        End With
        MyConnectionODB_ptrRT.Close()
        ' Launches the executable from the folder stored under the App Paths registry key for
        ' MSACCESS.EXE, in runtime mode with the workgroup file. It opens RTupdate12.mde as the
        ' same user and password and passes the package folder after RTdir=. Shell does not wait,
        ' so this form closes while that process carries on.
        Try
            Shell(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE", "Path", Nothing) & "MsAccess.exe " & "/Runtime /WrkGrp " & Chr(34) & strPath_RT & "WelnolioRt.Mdw" & Chr(34) & " " _
              & Chr(34) & strPath_RT & "RTupdate12.mde" & Chr(34) & " /User Develop /Pwd " & Password_RT & " /Cmd RTdir=" & Path_ptr_RT12 & "#RTdir",
            AppWinStyle.MinimizedFocus, False)
        Catch ex As Exception
            ' A missing registry value or executable ends up here, and the form still closes
            ' afterwards.
            MsgBox("Errore Avvio Runtime")
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the four values through LetturaCommandLine. Lic, RelRT and PathDitte are required, and
    ''' the form closes when any of them is empty; the 32bit value may be empty.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim RigaComando As String = Command()
        G_strLic = LetturaCommandLine(RigaComando, "Lic")
        G_strRelRT = LetturaCommandLine(RigaComando, "RelRT")
        G_strPathDitte = LetturaCommandLine(RigaComando, "PathDitte")
        G_32bit = LetturaCommandLine(RigaComando, "32bit")
        If G_strLic = "" Or G_strRelRT = "" Or G_strPathDitte = "" Then
            Beep()
            MsgBox("Non è possibile procedere con l'Aggiornamento Automatico da Internet.", MsgBoxStyle.Critical, "WELNOLIO AUTO-AGGIORNAMENTO")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs every check before a download: it finds the host from a primary page, runs a begin,
    ''' data and end exchange with it, asks whether an update is authorised and which release is
    ''' published, and compares that release with RelRT. Each failing step shows a message and
    ''' stops; only a confirmed, equal or newer release reaches Scarica.
    ''' </summary>
    Private Async Sub Avvia_Click(sender As Object, e As EventArgs) Handles Avvia.Click
        Cursor = Cursors.WaitCursor
        Dim Risposta As String = Await GetRequest("Http://www.vendor.example/UPD_VENDOR12.Htm")
        Dim Inizio As Integer = 0
        Dim Fine As Integer = 0
        Dim IpServer As String = ""
        Dim Dominio As String = ""
        Dim UrlServer As String = ""
        Dim Release As String = ""
        Dim strPath_RT As String = Application.StartupPath & "\"
        ' Each tag value is cut out with 1-based InStr and Mid. If <IPMIKA> starts at position 1,
        ' Inizio becomes 1 + 8 = 9; if </IPMIKA> starts at 20, Mid takes 20 - 9 = 11 characters.
        ' Only the presence of <IPMIKA> decides whether the page is usable.
        Inizio = InStr(Risposta, "<IPMIKA>")
        If Inizio > 0 Then
            Inizio = Inizio + Len("<IPMIKA>")
            Fine = InStr(Risposta, "</IPMIKA>")
            IpServer = Mid(Risposta, Inizio, Fine - Inizio)
            Inizio = 0
            Fine = 0
            Inizio = InStr(Risposta, "<DOMINIO>")
            Inizio = Inizio + Len("<DOMINIO>")
            Fine = InStr(Risposta, "</DOMINIO>")
            Dominio = Mid(Risposta, Inizio, Fine - Inizio)
            Inizio = 0
            Fine = 0
            Inizio = InStr(Risposta, "<URL>")
            Inizio = Inizio + Len("<URL>")
            Fine = InStr(Risposta, "</URL>")
            UrlServer = Mid(Risposta, Inizio, Fine - Inizio)
        Else
            Beep()
            MsgBox("Interrogazione server primario non riuscita.", MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End If
        Annulla.Enabled = True
        ' This first check must return exactly VABENEINIZIO, while the later answers only need to
        ' contain their marker.
        Risposta = Await GetRequest("Http://" & IpServer & "/welnolio/LiveUpdRT12/Check.asp?INFO=INIZIOTRASMISSIONE")
        If Risposta <> "VABENEINIZIO" Then
            Beep()
            MsgBox("Errore 001 di comunicazione con il Computer Host", MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' Ditte.Mdb lives in the PathDitte folder but uses the workgroup file beside this
        ' executable.
        Dim MyConnectionODB_Ditte As New Data.OleDb.OleDbConnection
        MyConnectionODB_Ditte.ConnectionString = "Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=0;Jet OLEDB:Database Password=;" & _
            "Data Source=" & G_strPathDitte & "Ditte.Mdb;" & _
            "Password=YOUR_DB_PASSWORD;Jet OLEDB:Engine Type=5;Jet OLEDB:Global Bulk Transactions=1;Provider=" & _
            """Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=" & strPath_RT & "WelnolioRT.mdw;Jet OLEDB:SFP=False;Extended Properties=;" & _
            "Mode=Share Deny None;Jet OLEDB:New Database Password=;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;" & _
            "Jet OLEDB:Compact Without Replica Repair=False;User ID=Develop;Jet OLEDB:Encrypt Database=False"
        MyConnectionODB_Ditte.Open()
        ' The ten selected columns fix the number and order of the fields sent for each row.
        Dim strSql_Ditte As String = "Select Denominazione, Indirizzo_Ditta, CAP_Città, Città, Provincia, CodFisc, Tel_Ditta, Fax_Ditta, Piva, Informazioni FROM Ditte;"
        Dim DitteCmd As New Data.OleDb.OleDbCommand()
        DitteCmd.Connection = MyConnectionODB_Ditte
        DitteCmd.CommandType = CommandType.Text
        DitteCmd.CommandText = strSql_Ditte
        Dim DtASet_Ditte As New DataSet
        Dim DtA_Ditte As New OleDb.OleDbDataAdapter(DitteCmd)
        Try
            DtA_Ditte.Fill(DtASet_Ditte, "Ditte")
        Catch ex As Exception
            Beep()
            MsgBox("Errore: " & Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            MyConnectionODB_Ditte.Close()
            Exit Sub
        End Try
        Dim strRichiesta As String = ""
        ' Each row of Ditte becomes one request: the license, then the ten column values, each
        ' followed by *F*, so a row produces eleven *F* markers. Ampersands inside values become §
        ' before escaping so they cannot split the query string; the outer Replace applies the
        ' same change to the unescaped license.
        For Each Riga As Object In DtASet_Ditte.Tables("Ditte").Rows
            strRichiesta = "/welnolio/LiveUpdRT12/Check.asp?INFO=" & G_strLic & "*F*"
            For Each Col As DataColumn In DtASet_Ditte.Tables("Ditte").Columns
                strRichiesta = strRichiesta & Uri.EscapeDataString(CStr(Nz(Riga.item(Col), "")).Replace("&", "§")) & "*F*"
            Next
            Risposta = Await GetRequest("Http://" & IpServer & Replace(strRichiesta, "&", "§"))
            ' Each row must be answered with text containing VABENESCRITTURA; the first row that
            ' is not stops the exchange and closes the Ditte connection.
            If InStr(Risposta, "VABENESCRITTURA") = 0 Then
                Beep()
                MsgBox("Errore 002 di comunicazione con il Computer Host", MsgBoxStyle.Critical, "WELNOLIO Live Update")
                Cursor = Cursors.Default
                MyConnectionODB_Ditte.Close()
                Exit Sub
            End If
        Next
        DtA_Ditte.Dispose()
        DtASet_Ditte.Dispose()
        MyConnectionODB_Ditte.Close()
        ' The end marker closes the exchange; only after it is the host asked about the license
        ' and release.
        Risposta = Await GetRequest("Http://" & IpServer & "/welnolio/LiveUpdRT12/Check.asp?INFO=FINETRASMISSIONE")
        If InStr(Risposta, "VABENEFINE") = 0 Then
            Beep()
            MsgBox("Errore 003 di comunicazione col Computer Host", MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End If
        Risposta = Await GetRequest("Http://" & IpServer & "/welnolio/LiveUpdRT12/LiveUpd.asp?LIC=" & G_strLic & "&RELRT=" & G_strRelRT)
        ' An empty answer and NON AUTORIZZATO are the two refusals handled here; any other text
        ' goes on to the REL= check.
        If Risposta = "" Then
            Beep()
            MsgBox("Interrogazione server secondario non riuscita.", MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        ElseIf Risposta = "NON AUTORIZZATO" Then
            Beep()
            MsgBox("La licenza annuale di WELNOLIO RealTime 12 è scaduta.", MsgBoxStyle.Critical, "WELNOLIO Live Update")
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.Default
        ' REL is reshaped by character position: 0102031530 becomes 01/02/03 15: 30, using
        ' characters 1-2, 3-4, 5-6, 7-8 and the last two. Both it and RelRT go through CDate under
        ' the current culture, and DateDiff with n counts whole minutes from the installed release
        ' to the published one.
        If InStr(Risposta, "REL=") > 0 Then
            Release = LetturaCommandLine(Risposta, "REL")
            Release = Mid(Release, 1, 2) & "/" & Mid(Release, 3, 2) & "/" & Mid(Release, 5, 2) & " " & Mid(Release, 7, 2) & ": " & Release.Substring(Release.Length - 2)
            Dim Differenza As Long = DateDiff("n", CDate(G_strRelRT), CDate(Release))
            ' Zero minutes means the same release; the user may still choose to reinstall,
            ' otherwise the click ends here.
            If Differenza = 0 Then
                Beep()
                Risposta = MsgBox("WELNOLIO RealTime 12 è già aggiornato all'ultima versione pubblicata." & ControlChars.NewLine & "Si desidera comunque rieffettuare l'aggiornamento?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "WELNOLIO Live Update")
                If Risposta <> MsgBoxResult.Yes Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            ' Zero or more means the published release is the same or newer. The download folder
            ' is deleted with its contents and recreated empty so GoUpdate's unzip meets no old
            ' files; if the delete fails, the user is asked to close the application and nothing
            ' is downloaded.
            If Differenza >= 0 Then
                If Dir(G_strPathDitte & "WELNOLIOInternetAGG", FileAttribute.Directory) <> "" Then
                    Try
                        Directory.Delete(G_strPathDitte & "WELNOLIOInternetAGG", True)
                    Catch ex As Exception
                        MsgBox("E' necessario chiudere l'applicazione WELNOLIO RTFE!" & ControlChars.NewLine & "Operazione ANNULLATA", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End Try
                End If
                MkDir(G_strPathDitte & "WELNOLIOInternetAGG")
                Risposta = MsgBox("Il Server per l'Aggiornamento Automatico ha concesso le autorizzazioni necessarie." & ControlChars.NewLine & "Proseguire con l'aggiornamento?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "WELNOLIO Live Update")
                ' Scarica returns at once; the rest of the update continues in the download
                ' completion handler.
                If Risposta = MsgBoxResult.Yes Then
                    Scarica()
                End If
            Else
                ' A negative difference means the installed release is newer than the published
                ' one, so nothing is downloaded.
                Beep()
                MsgBox("WELNOLIO RealTime 12 è più recente di quello publicato On-Line.", MsgBoxStyle.Exclamation, "WELNOLIO Live Update")
            End If
        Else
            ' An answer without REL= is treated as a failed query.
            MsgBox("Interrogazione server secondario non riuscita.", MsgBoxStyle.Critical, "WELNOLIO Live Update")
        End If
        Cursor = Cursors.Default
    End Sub
End Class
