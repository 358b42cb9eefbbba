Namespace Mails
''' <summary>
''' A report: its entries, the subject that MailSender formats with today's date, and the converter
''' that renders it as text or HTML.
''' </summary>
Public Class MensajeMail
    Implements IMensajeMail

    Private _convertidor As IConvertirMensajeMailToString

    Public Sub New(ByVal convertidor As IConvertirMensajeMailToString)
        _convertidor = convertidor
    End Sub

    Private _Asunto As String
    Public Property Asunto() As String
        Get
            Return _Asunto
        End Get
        Set(ByVal value As String)
            _Asunto = value
        End Set
    End Property

    Private _Contenido As New List(Of ContenidoMensajeMail)
    Public ReadOnly Property Contenido() As List(Of ContenidoMensajeMail) Implements IMensajeMail.Contenido
        Get
            Return _Contenido
        End Get
    End Property

    ''' <summary>
    ''' True when an entry is an Error or a Critical.
    ''' </summary>
    Public ReadOnly Property ConError() As Boolean
        Get
            Return _Contenido.Exists(Function(c) c.Tipo = TraceEventType.Error OrElse c.Tipo = TraceEventType.Critical)
        End Get
    End Property

    Public ReadOnly Property ConWarning() As Boolean
        Get
            Return _Contenido.Exists(Function(c) c.Tipo = TraceEventType.Warning)
        End Get
    End Property

    Public Function ContenidoToString(ByVal nivel As TraceEventType, ByVal conTimeStamp As Boolean) As String
        Return _convertidor.ToString(Me, nivel, conTimeStamp)
    End Function
End Class
End Namespace
