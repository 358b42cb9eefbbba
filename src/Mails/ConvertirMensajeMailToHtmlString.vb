' Renders a message's content entries as a simple HTML body, one entry per line ending in <BR>.
' Only entries at or above a chosen severity are kept, and each can optionally be prefixed with
' its timestamp.
Imports System.Text

Namespace Mails
Public Class ConvertirMensajeMailToHtmlString
    Implements IConvertirMensajeMailToString
    Friend Overloads Function ToString(ByVal mm As IMensajeMail, ByVal nivel As System.Diagnostics.TraceEventType, ByVal conTimeStamp As Boolean) As String Implements IConvertirMensajeMailToString.ToString
        Dim sb As New StringBuilder
        Dim formato As String
        formato = "{0}<BR>"
        If conTimeStamp Then
            formato = "{1:dd/MM/yyyy HH:mm:ss.fff} - {0}<BR>"
        End If
        sb.AppendLine("<BODY>")
        For Each cont As ContenidoMensajeMail In mm.Contenido
            ' TraceEventType values grow as severity falls (Critical 1, Error 2, Warning 4,
            ' Information 8). So nivel Warning keeps Critical, Error and Warning and drops
            ' Information.
            If cont.Tipo <= nivel Then
                ' Errors are bolded and warnings italicised, while Critical entries pass the
                ' filter but get no prefix or tag.
                If (cont.Tipo = TraceEventType.Error) Then
                    sb.AppendLine("<B>")
                    sb.Append("ERROR - ")
                ElseIf (cont.Tipo = TraceEventType.Warning) Then
                    sb.AppendLine("<I>")
                    sb.Append("ADVERTENCIA - ")
                End If

                sb.AppendFormat(formato, cont.Mensaje, cont.TimeStamp)
                If (cont.Tipo = TraceEventType.Error) Then
                    sb.AppendLine("</B>")
                ElseIf (cont.Tipo = TraceEventType.Warning) Then
                    sb.AppendLine("</I>")
                End If
            End If
        Next
        sb.AppendLine("</BODY>")
        Return sb.ToString
    End Function

End Class
End Namespace
