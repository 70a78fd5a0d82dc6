''' <summary>
''' Helpers for pulling a named value out of a parameter string, replacing a database null with a
''' default, and fetching a URL's body as text; the functions are independent.
''' </summary>
Module Module1
    Public Function LetturaCommandLine(strParametri As String, QualeParametro As String) As String
        On Error Resume Next
        Dim InizioParametro, FineParametro As Integer
        ' The value sits between "NAME=" and "#NAME" and the match is case-sensitive; e.g.
        ' "A=12#A" with "A" gives start 3, end marker at 5, so Mid returns "12".
        InizioParametro = InStr(strParametri, QualeParametro & "=", vbBinaryCompare)
        If InizioParametro > 0 Then
            InizioParametro = InizioParametro + Len(QualeParametro) + 1
            FineParametro = InStr(strParametri, "#" & QualeParametro, vbBinaryCompare)
            LetturaCommandLine = Mid(strParametri, InizioParametro, FineParametro - InizioParametro)
        Else
            Beep()
            MsgBox("Richiesta parametro erranto in Funzione LetturaCommandLine", MsgBoxStyle.Critical)

        End If
    End Function

    'sostituisce la funzione Nz() di vba access
    Public Function Nz(obj, seNullo)
        ' Only DBNull is replaced; Nothing is returned unchanged.
        If obj Is DBNull.Value Then Return seNullo
        Return obj
    End Function

    Public Async Function GetRequest(url As String) As Task(Of String)
        ' Each call creates and disposes its own client, and the status code is not checked, so an
        ' error page's body is returned as text.
        Using client As New System.Net.Http.HttpClient
            Using response As System.Net.Http.HttpResponseMessage = Await client.GetAsync(url)
                Using content As System.Net.Http.HttpContent = response.Content
                    Return Await content.ReadAsStringAsync
                End Using
            End Using
        End Using
    End Function
End Module
