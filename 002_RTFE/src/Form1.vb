' Shows the EFatt invoice table of the database named in the program's settings in a grid, and
' refreshes it after the actions that can change it. Load copies the settings into program-wide
' variables before any button can be pressed. The download and import buttons pass PercorsoF and
' PIVA, along with the form's single connection, to their routines. AggiornaDatagrid reopens that
' connection on each call and closes it again after filling.
Imports System.Data.OleDb

Public Class Form1
    Dim ConnessioneDB As New OleDbConnection

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' IMPOSTAZIONI DEL PROGRAMMA IN Globali, PRIMA DI OGNI CHIAMATA PEC
        PEC_Ditta = My.Settings.PEC_Ditta
        PEC_Psw = My.Settings.PEC_Psw
        Server_IMAP = My.Settings.Server_IMAP
        Porta_IMAP = My.Settings.Porta_IMAP
        PIVA = My.Settings.PIVA
        PercorsoF = My.Settings.PercorsoF
        Email_SDI = My.Settings.Email_SDI
        ConnStringDati = My.Settings.ConnStringDati
        AggiornaDatagrid()
    End Sub

    Public Sub AggiornaDatagrid()
        ' LEGGE LE FATTURE EFatt
        ConnessioneDB.ConnectionString = ConnStringDati
        If ConnessioneDB.State <> ConnectionState.Open Then ConnessioneDB.Open()
        ' A new dataset on each call, so the grid is rebound to freshly read rows rather than rows
        ' appended to the previous table.
        Dim Data As New WelnolioDatiDataSet
        Dim Comando As New OleDbCommand("SELECT * FROM EFatt ORDER BY IDEF", ConnessioneDB)
        Dim DatiFatture As New OleDbDataAdapter(Comando)
        DatiFatture.Fill(Data, "EFatt")
        ConnessioneDB.Close()
        DataGridView1.DataSource = Data.EFatt
    End Sub

    Private Sub PulsanteRicevute_Click(sender As Object, e As EventArgs) Handles PulsanteRicevute.Click
        Cursor = Cursors.WaitCursor
        DownloadMessages(ConnessioneDB, PercorsoF, PIVA)
        AggiornaDatagrid()
        Cursor = Cursors.Default
    End Sub

    Private Sub PulsanteInviate_Click(sender As Object, e As EventArgs) Handles PulsanteInviate.Click
        Cursor = Cursors.WaitCursor
        DownloadMessagesSent(ConnessioneDB, PercorsoF, PIVA)
        AggiornaDatagrid()
        Cursor = Cursors.Default
    End Sub

    Private Sub PulsanteImporta_Click(sender As Object, e As EventArgs) Handles PulsanteImporta.Click
        ' Unlike the other buttons, no refresh follows the import, so imported rows show only at
        ' the next refresh.
        ImportaFatture(ConnessioneDB, PercorsoF, PIVA)
    End Sub

    Private Sub PulsanteEsporta_Click(sender As Object, e As EventArgs) Handles PulsanteEsporta.Click
        Form2.ShowDialog()
        AggiornaDatagrid()
    End Sub

    Private Sub PulsanteQuota_Click(sender As Object, e As EventArgs) Handles PulsanteQuota.Click
        LabelQuota.Text = Capabilities()
    End Sub
End Class
