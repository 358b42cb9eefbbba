Public Class MensajeMailTests
    Private Shared ReadOnly Fecha As New Date(2026, 12, 16, 9, 5, 7, 123)

    Private Shared Function Reporte(ByVal convertidor As IConvertirMensajeMailToString) As MensajeMail
        Dim mm As New MensajeMail(convertidor)
        For Each tipo In {TraceEventType.Critical, TraceEventType.Error, TraceEventType.Warning, TraceEventType.Information}
            mm.Contenido.Add(New ContenidoMensajeMail With {.Tipo = tipo, .Mensaje = tipo.ToString, .TimeStamp = Fecha})
        Next
        Return mm
    End Function

    <Fact>
    Public Sub TextoConservaLoMasSeveroYEnmarcaErroresYAdvertencias()
        ' The text converter prints timestamps to the millisecond, so the fixed timestamp keeps
        ' the expected string stable.
        Dim ts = Fecha.ToString("dd/MM/yyyy HH:mm:ss.fff")
        Dim igual = New String("="c, 40), guion = New String("-"c, 40)
        Dim esperado = String.Join(Environment.NewLine, {ts & " - Critical", igual, "ERROR - " & ts & " - Error", igual,
                                                         guion, "ADVERTENCIA - " & ts & " - Warning", guion, ""})
        ' Each line ends with NewLine, including the last one, hence the trailing empty element in
        ' the join.
        Assert.Equal(esperado, Reporte(New ConvertirMensajeMailToString).ContenidoToString(TraceEventType.Warning, True))
    End Sub

    <Fact>
    Public Sub HtmlConservaLoMasSeveroYMarcaErroresYAdvertencias()
        Dim esperado = String.Join(Environment.NewLine, {"<BODY>", "Critical<BR><B>", "ERROR - Error<BR></B>",
                                                         "<I>", "ADVERTENCIA - Warning<BR></I>", "</BODY>", ""})
        ' With conTimeStamp False the HTML lines carry only the message, with no timestamp or
        ' separator before it.
        Assert.Equal(esperado, Reporte(New ConvertirMensajeMailToHtmlString).ContenidoToString(TraceEventType.Warning, False))
    End Sub
End Class
