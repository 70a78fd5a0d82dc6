''' <summary>
''' Holds program-wide mutable settings: mail account credentials, IMAP and SMTP hosts and ports,
''' identifiers, a path, a connection string and two message-suppression flags; strings start empty,
''' ports zero, flags False until assigned.
''' </summary>
Module Globali
    Public PEC_Ditta As String = ""
    Public Server_IMAP As String = ""
    Public PEC_Psw As String = ""
    Public Porta_IMAP As Integer
    Public Server_SMTP As String = ""
    Public Porta_SMTP As Integer
    Public PIVA As String = ""
    Public CF_Trasmitt As String = ""
    Public PercorsoF As String = ""
    Public Email_SDI As String = ""
    Public ConnStringDati As String = ""
    Public IgnoraMessaggioFilePresente As Boolean
    Public IgnoraMessaggioFatturaNonNostra As Boolean
End Module
