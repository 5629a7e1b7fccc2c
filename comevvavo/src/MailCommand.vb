''' <summary>
''' Base of the protocol commands: keeps the protocol log, one line an entry, that the commands fill
''' and MailControl drains.
''' </summary>
Public Class MailCommand

    Protected Friend protocolLog As New Queue()

End Class
