Namespace Mails
''' <summary>
''' A report whose entries the converters enumerate.
''' </summary>
Public Interface IMensajeMail
    ReadOnly Property Contenido() As List(Of ContenidoMensajeMail)
End Interface
End Namespace
