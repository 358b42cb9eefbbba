Namespace Mails
''' <summary>
''' Renders a report at a level. A MensajeMail is given one and renders its ContenidoToString
''' through it.
''' </summary>
Public Interface IConvertirMensajeMailToString
    Function ToString(ByVal mm As IMensajeMail, ByVal nivel As System.Diagnostics.TraceEventType, ByVal conTimeStamp As Boolean) As String
End Interface
End Namespace
