' Holds one line of a mail report: its text, when it was recorded and its TraceEventType, which
' the converters compare with a chosen level to decide whether the line appears.
Namespace Mails
Public Class ContenidoMensajeMail
    Private _Mensaje As String
    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal value As String)
            _Mensaje = value
        End Set
    End Property

    Private _TimeStamp As Date
    Public Property TimeStamp() As Date
        Get
            Return _TimeStamp
        End Get
        Set(ByVal value As Date)
            _TimeStamp = value
        End Set
    End Property

    ''' <summary>
    ''' Lower values are more severe, so Critical passes every defined filter level.
    ''' </summary>
    Private _Tipo As System.Diagnostics.TraceEventType
    Public Property Tipo() As System.Diagnostics.TraceEventType
        Get
            Return _Tipo
        End Get
        Set(ByVal value As System.Diagnostics.TraceEventType)
            _Tipo = value
        End Set
    End Property
End Class
End Namespace
