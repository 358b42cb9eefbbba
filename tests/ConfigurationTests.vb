<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The loaders read from the current folder: the shipped files are in the output folder.
''' </summary>
Public Class ConfigurationTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts in the output folder where
    ''' the shipped XML files sit. The current folder belongs to the whole process, which is why
    ''' parallel test runs are disabled for the assembly.
    ''' </summary>
    Public Sub New()
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
    End Sub

    ''' <summary>
    ''' Moves to a fresh, empty temporary folder, so the loaders see no shipped file, only what the
    ''' test writes there.
    ''' </summary>
    Private Shared Sub CarpetaNueva()
        Directory.SetCurrentDirectory(Directory.CreateTempSubdirectory().FullName)
    End Sub

    <Fact>
    Public Sub DBConfigLeeElArchivoEntregado()
        Dim cfg As New DBConfig
        Assert.Equal("Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres", cfg.ConnectionString)
        Assert.Equal({"postgres"}, cfg.Base)
        Assert.Equal("/tmp/ValvoVex", cfg.Path)
        Assert.Equal("/tmp/ValvoVex/Copia", cfg.PathCopia)
    End Sub

    <Fact>
    Public Sub DBConfigSeparaBasePorPuntoYComa()
        CarpetaNueva()
        ' Three pieces come back for "A;B;": the split keeps the empty piece after the trailing
        ' semicolon instead of dropping it.
        File.WriteAllText("DBConfig.xml", "<Config><Base>A;B;</Base></Config>")
        Assert.Equal({"A", "B", ""}, New DBConfig().Base)
    End Sub

    <Fact>
    Public Sub MailConfigLeeElArchivoEntregado()
        Dim cfg As New MailConfig
        Assert.Equal(SmtpDeliveryMethod.SpecifiedPickupDirectory, cfg.SendUsing)
        Assert.Equal(0, cfg.SmtpAuthenticate)
        Assert.Equal("localhost", cfg.SmtpServer)
        Assert.Equal(25, cfg.SmtpServerPort)
        Assert.Equal(100000, cfg.SmtpConnectionTimeout)
        Assert.Equal("valvovex@localhost", cfg.From.Address)
        Assert.Equal("valvovex", cfg.User)
        Assert.Equal("secreto", cfg.Pwd)
        Assert.Equal("/tmp/ValvoVex/Mails", cfg.PickupDirectoryLocation)
        Assert.Equal("operador@localhost", Assert.Single(cfg.To).Address)
    End Sub

    <Fact>
    Public Sub ScheduleConfigLeeElArchivoEntregado()
        Dim cfg As New ScheduleConfig
        Assert.Equal({8, 20, 60, 60000}, {cfg.TimeFrom, cfg.TimeTo, cfg.Frequence, cfg.ThreadSleep})
        Assert.Equal({False, True, True, True, True, True, False},
                     {cfg.SundayEjec, cfg.MondayEjec, cfg.TuesdayEjec, cfg.WednesdayEjec, cfg.ThursdayEjec, cfg.FridayEjec, cfg.SaturdayEjec})
    End Sub

    ''' <summary>
    ''' Every loader needs its file in the current folder: a missing file raises
    ''' FileNotFoundException, and truncated XML raises XmlException.
    ''' </summary>
    <Fact>
    Public Sub LosCargadoresRechazanArchivosFaltantesOInvalidos()
        CarpetaNueva()
        Assert.Throws(Of FileNotFoundException)(Function() New DBConfig)
        Assert.Throws(Of FileNotFoundException)(Function() New MailConfig)
        Assert.Throws(Of FileNotFoundException)(Function() New ScheduleConfig)
        File.WriteAllText("DBConfig.xml", "<Config><Base>")
        Assert.Throws(Of Xml.XmlException)(Function() New DBConfig)
        ' Each case writes a file holding only one bad element: an unknown delivery method, a
        ' non-numeric port, an address without "@", or a recipient list where the first address
        ' parses and the second does not.
        For Each malo In {"<SendUsing>si</SendUsing>", "<SmtpServerPort>25a</SmtpServerPort>", "<From>sin arroba</From>", "<Tos><To>a@b</To><To>mal</To></Tos>"}
            File.WriteAllText("MailConfig.xml", "<Mail>" & malo & "</Mail>")
            Assert.Throws(Of FormatException)(Function() New MailConfig)
        Next
        ' A non-numeric hour and a non-boolean day flag must likewise raise FormatException.
        For Each malo In {"<TimeFrom>ocho</TimeFrom>", "<Monday>si</Monday>"}
            File.WriteAllText("ScheduleConfig.xml", "<ScheduleDT>" & malo & "</ScheduleDT>")
            Assert.Throws(Of FormatException)(Function() New ScheduleConfig)
        Next
    End Sub
End Class
