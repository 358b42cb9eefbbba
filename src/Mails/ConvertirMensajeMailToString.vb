' Renders a message's content entries as plain text, one entry per line. Only entries at or above
' a severity level are kept, each optionally timestamped as day/month/year with milliseconds.
Imports System.Text

Namespace Mails
Public Class ConvertirMensajeMailToString
    Implements IConvertirMensajeMailToString
    Friend Overloads Function ToString(ByVal mm As IMensajeMail, ByVal nivel As System.Diagnostics.TraceEventType, ByVal conTimeStamp As Boolean) As String Implements IConvertirMensajeMailToString.ToString
        Dim sb As New StringBuilder
        Dim formato As String
        formato = "{0}"
        If conTimeStamp Then
            formato = "{1:dd/MM/yyyy HH:mm:ss.fff} - {0}"
        End If
        For Each cont As ContenidoMensajeMail In mm.Contenido
            ' Uses the same severity filter as the HTML converter, where smaller TraceEventType
            ' values are more severe.
            If cont.Tipo <= nivel Then
                If (cont.Tipo = TraceEventType.Error) Then
                    ' Errors are framed above and below by 40 equals signs and warnings by 40
                    ' hyphens. Other kept entries, including Critical, appear without a frame.
                    sb.AppendLine(New String("="c, 40))
                    sb.Append("ERROR - ")
                ElseIf (cont.Tipo = TraceEventType.Warning) Then
                    sb.AppendLine(New String("-"c, 40))
                    sb.Append("ADVERTENCIA - ")
                End If

                sb.AppendFormat(formato, cont.Mensaje, cont.TimeStamp).AppendLine()
                If (cont.Tipo = TraceEventType.Error) Then
                    sb.AppendLine(New String("="c, 40))
                ElseIf (cont.Tipo = TraceEventType.Warning) Then
                    sb.AppendLine(New String("-"c, 40))
                End If
            End If
        Next

        Return sb.ToString
    End Function
End Class
End Namespace
