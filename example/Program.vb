''' <summary>
''' Example: runs the query given on the command line and mails its rows as an HTML report, with
''' the settings that ship with src/ and this machine's stand-ins (README).
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        ' A real installation registers SqlClient here; the stand-in is PostgreSQL through Npgsql.
        DbProviderFactories.RegisterFactory("System.Data.SqlClient", Npgsql.NpgsqlFactory.Instance)

        Dim horario As New ScheduleConfig
        Dim dias = {horario.SundayEjec, horario.MondayEjec, horario.TuesdayEjec, horario.WednesdayEjec,
                    horario.ThursdayEjec, horario.FridayEjec, horario.SaturdayEjec}
        Console.WriteLine("Horario: de {0} a {1}, cada {2}; dias: {3}", horario.TimeFrom, horario.TimeTo, horario.Frequence,
                          String.Join(", ", Enumerable.Range(0, 7).Where(Function(d) dias(d)).Select(Function(d) CType(d, DayOfWeek))))

        Dim mm As New MensajeMail(New ConvertirMensajeMailToHtmlString) With {.Asunto = "Consulta del {0:dd/MM/yyyy}"}
        For Each fila As DataRow In New DataAccess(New DBConfig).GetDataTable(args(0)).Rows
            mm.Contenido.Add(New ContenidoMensajeMail With {.Tipo = TraceEventType.Information, .Mensaje = String.Join(" | ", fila.ItemArray), .TimeStamp = Now})
        Next
        Console.WriteLine("{0} filas", mm.Contenido.Count)

        Dim enviador As New MailSender
        Dim cfg = enviador.Config
        If cfg.SendUsing = Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory Then IO.Directory.CreateDirectory(cfg.PickupDirectoryLocation)
        enviador.SendMail(mm, TraceEventType.Information, True)
        If cfg.SendUsing = Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory Then
            Console.WriteLine("Correo escrito en {0}", New IO.DirectoryInfo(cfg.PickupDirectoryLocation).GetFiles().MaxBy(Function(f) f.LastWriteTime)?.FullName)
        Else
            Console.WriteLine("Correo enviado por {0}:{1} a {2}", cfg.SmtpServer, cfg.SmtpServerPort, cfg.To)
        End If
    End Sub
End Module
