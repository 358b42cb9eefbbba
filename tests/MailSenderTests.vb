''' <summary>
''' Sends through the shipped MailConfig.xml, copied to a new current folder with its pickup
''' directory and SmtpServer replaced and a second recipient. Bodies are quoted-printable: their
''' soft line breaks are joined before reading.
''' </summary>
Public Class MailSenderTests
    ''' <summary>
    ''' Loads the shipped config from the output folder and points the pickup directory at a new
    ''' Mails subfolder. It also sets SmtpServer and adds a second To, then saves the copy in a
    ''' temporary folder and makes that folder current, so MailSender reads this copy. It returns
    ''' the pickup folder.
    ''' </summary>
    Private Shared Function Preparar(ByVal servidor As String) As String
        Dim cfg = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "MailConfig.xml"))
        Dim carpeta = Directory.CreateTempSubdirectory().FullName
        Dim correo = Directory.CreateDirectory(Path.Combine(carpeta, "Mails")).FullName
        cfg.Root.Element("PickupDirectoryLocation").Value = correo
        cfg.Root.Element("SmtpServer").Value = servidor
        cfg.Root.Element("Tos").Add(<To>auditor@localhost</To>)
        cfg.Save(Path.Combine(carpeta, "MailConfig.xml"))
        Directory.SetCurrentDirectory(carpeta)
        Return correo
    End Function

    Private Shared Function Retirar(ByVal correo As String) As String
        ' Exactly one message file is expected. Removing the "=" soft breaks keeps long lines
        ' whole for Contains, and deleting the file lets the next send in the same test again
        ' leave a single file.
        Dim archivo = Assert.Single(Directory.GetFiles(correo))
        Dim texto = File.ReadAllText(archivo).Replace("=" & vbCrLf, "")
        File.Delete(archivo)
        Return texto
    End Function

    <Fact>
    Public Sub SendMailEscribeUnMensajeEnLaCarpetaDeRecogida()
        Dim correo = Preparar("localhost")
        Dim adjunto As New Attachment(New MemoryStream(Text.Encoding.ASCII.GetBytes("1;2")), "datos.csv")
        Call New MailSender().SendMail("Prueba", "Cuerpo del mensaje", adjunto, False)
        Dim eml = Retirar(correo)
        Assert.Contains("From: valvovex@localhost", eml)
        Assert.Contains("To: operador@localhost, auditor@localhost", eml)
        Assert.Contains("Subject: Prueba", eml)
        Assert.Contains("Cuerpo del mensaje", eml)
        Assert.Contains("datos.csv", eml)
    End Sub

    <Fact>
    Public Sub SendMailDeReporteAnteponeElEstadoYFormateaElAsunto()
        Dim correo = Preparar("localhost")
        ' The subject prefix follows the most severe entry. A Critical makes it "ERROR - " even
        ' next to a Warning, a Warning without errors gives "ADVERTENCIA - ", and anything else
        ' gives "EXITOSO - ".
        Dim casos = {({TraceEventType.Warning, TraceEventType.Critical}, "ERROR - "),
                     ({TraceEventType.Verbose, TraceEventType.Warning}, "ADVERTENCIA - "),
                     ({TraceEventType.Verbose, TraceEventType.Information}, "EXITOSO - ")}
        For Each caso In casos
            Dim mm As New MensajeMail(New ConvertirMensajeMailToHtmlString) With {.Asunto = "Reporte {0:yyyy-MM-dd}"}
            For Each tipo In caso.Item1
                mm.Contenido.Add(New ContenidoMensajeMail With {.Tipo = tipo, .Mensaje = "entrada " & tipo.ToString, .TimeStamp = Now})
            Next
            Call New MailSender().SendMail(mm, TraceEventType.Information, True)
            Dim eml = Retirar(correo)
            ' The {0:yyyy-MM-dd} placeholder in Asunto is filled with today's date.
            Assert.Contains("Subject: " & caso.Item2 & "Reporte " & Today.ToString("yyyy-MM-dd"), eml)
            Assert.Contains("text/html", eml)
            ' Level Information keeps the second entry and drops Verbose. Timestamps are on, so a
            ' separator comes before the message.
            Assert.Contains(" - entrada " & caso.Item1(1).ToString & "<BR>", eml)
            Assert.DoesNotContain("entrada Verbose", eml)
        Next
    End Sub

    <Fact>
    Public Sub SinServidorNoSeEnviaNada()
        ' With an empty SmtpServer nothing reaches the pickup folder, even though the delivery
        ' method is the pickup directory.
        Dim correo = Preparar("")
        Call New MailSender().SendMail("Prueba", "Cuerpo", Nothing, False)
        Assert.Empty(Directory.GetFiles(correo))
    End Sub
End Class
