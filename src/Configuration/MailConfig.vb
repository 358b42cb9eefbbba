' Loads SMTP settings from MailConfig.xml in the current working directory when an instance is
' constructed, for use by MailSender. LoadFile walks the children of the root Mail element,
' parsing booleans, integers and addresses and decrypting the password. It then makes a second
' pass over the Tos element to fill the recipient list. Any unparsable value, such as "yes" for a
' boolean or a non-numeric port, makes the constructor throw. The nullable SSL and authentication
' flags are not read from the file and stay Nothing unless a caller sets them.
Namespace Configuration
Public Class MailConfig
    Private _xmld As New System.Xml.XmlDocument

    Public Sub New()
        _xmld.Load("MailConfig.xml")

        LoadFile()
    End Sub

    Private Sub LoadFile()
        Dim cfgsNodes As System.Xml.XmlNodeList
        cfgsNodes = _xmld.SelectNodes("/Mail")
        Dim nodo As System.Xml.XmlNode
        Dim nodoHijo As System.Xml.XmlNode
        For Each nodo In cfgsNodes
            For Each nodoHijo In nodo.ChildNodes
                Select Case nodoHijo.Name
                    Case "SendUsing"
                        ' Boolean.Parse accepts only True or False, in any letter case. True
                        ' selects delivery by writing files to PickupDirectoryLocation, and False
                        ' sends over the network to SmtpServer.
                        If Boolean.Parse(nodoHijo.InnerText) Then
                            Me.SendUsing = Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory
                        Else
                            Me.SendUsing = Net.Mail.SmtpDeliveryMethod.Network
                        End If

                    Case "SmtpAuthenticate"
                        ' Stored as 1 or 0 rather than as a Boolean.
                        Me.SmtpAuthenticate = If(Boolean.Parse(nodoHijo.InnerText), 1, 0)

                    Case "SmtpServer"
                        Me.SmtpServer = nodoHijo.InnerText

                    Case "SmtpServerPort"
                        ' Integer.Parse throws on empty or non-numeric text, and an absent element
                        ' leaves the port at 0.
                        Me.SmtpServerPort = Integer.Parse(nodoHijo.InnerText)

                    Case "SmtpConnectionTimeout"
                        Me.SmtpConnectionTimeout = Integer.Parse(nodoHijo.InnerText)

                    Case "From"
                        ' MailAddress validates the text, so a malformed From address throws here.
                        Me.From = New Net.Mail.MailAddress(nodoHijo.InnerText)

                    Case "User"
                        Me.User = nodoHijo.InnerText

                    Case "Pwd"
                        Dim cript As New Eniac.Ayudantes.Criptografia()
                        Me.Pwd = cript.DecryptString128Bit(nodoHijo.InnerText, "clave")

                    Case "PickupDirectoryLocation"
                        Me.PickupDirectoryLocation = nodoHijo.InnerText
                End Select
            Next
        Next
        ' The Tos element is also met in the first loop but matches no case there. Here each of
        ' its children, whatever its name, becomes one recipient, and recipients accumulate across
        ' repeated Tos elements.
        cfgsNodes = _xmld.SelectNodes("/Mail/Tos")
        For Each nodo In cfgsNodes
            For Each nodoHijo In nodo.ChildNodes
                Me.To.Add(New Net.Mail.MailAddress(nodoHijo.InnerText))
            Next
        Next
    End Sub

    Private _pickupDirectoryLocation As String
    Public Property PickupDirectoryLocation() As String
        Get
            Return _pickupDirectoryLocation
        End Get
        Set(ByVal value As String)
            _pickupDirectoryLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Network, the enum's zero value, when the SendUsing element is absent.
    ''' </summary>
    Private _sendUsing As System.Net.Mail.SmtpDeliveryMethod
    Public Property SendUsing() As System.Net.Mail.SmtpDeliveryMethod
        Get
            Return _sendUsing
        End Get
        Set(ByVal value As System.Net.Mail.SmtpDeliveryMethod)
            _sendUsing = value
        End Set
    End Property

    Private _smtpAuthenticate As Integer
    Public Property SmtpAuthenticate() As Integer
        Get
            Return _smtpAuthenticate
        End Get
        Set(ByVal value As Integer)
            _smtpAuthenticate = value
        End Set
    End Property

    Private _smtpServer As String
    Public Property SmtpServer() As String
        Get
            Return _smtpServer
        End Get
        Set(ByVal value As String)
            _smtpServer = value
        End Set
    End Property

    Private _smtpServerPort As Integer
    Public Property SmtpServerPort() As Integer
        Get
            Return _smtpServerPort
        End Get
        Set(ByVal value As Integer)
            _smtpServerPort = value
        End Set
    End Property

    Private _smtpConnectionTimeout As Integer
    ''' <summary>
    ''' Passed straight to SmtpClient.Timeout, which counts milliseconds, and left at 0 if the
    ''' element is missing.
    ''' </summary>
    Public Property SmtpConnectionTimeout() As Integer
        Get
            Return _smtpConnectionTimeout
        End Get
        Set(ByVal value As Integer)
            _smtpConnectionTimeout = value
        End Set
    End Property


    Private _pwd As String
    Public Property Pwd() As String
        Get
            Return _pwd
        End Get
        Set(ByVal value As String)
            _pwd = value
        End Set
    End Property

    Private _user As String
    Public Property User() As String
        Get
            Return _user
        End Get
        Set(ByVal value As String)
            _user = value
        End Set
    End Property

    Private _from As System.Net.Mail.MailAddress
    Public Property From() As System.Net.Mail.MailAddress
        Get
            Return _from
        End Get
        Set(ByVal value As System.Net.Mail.MailAddress)
            _from = value
        End Set
    End Property

    Private _to As System.Net.Mail.MailAddressCollection
    Public Property [To]() As System.Net.Mail.MailAddressCollection
        Get
            ' Created lazily so LoadFile can add recipients without initialising the collection
            ' first.
            If _to Is Nothing Then
                _to = New System.Net.Mail.MailAddressCollection
            End If
            Return _to
        End Get
        Set(ByVal value As System.Net.Mail.MailAddressCollection)
            _to = value
        End Set
    End Property

    ''' <summary>
    ''' While this is Nothing, MailSender leaves SmtpClient.EnableSsl at its default.
    ''' </summary>
    Private _RequiereSSL? As Boolean
    Public Property RequiereSSL() As Boolean?
        Get
            Return _RequiereSSL
        End Get
        Set(ByVal value As Boolean?)
            _RequiereSSL = value
        End Set
    End Property

    ''' <summary>
    ''' When set, MailSender uses default credentials only if this is False.
    ''' </summary>
    Private _RequiereAutenticacion? As Boolean
    Public Property RequiereAutenticacion() As Boolean?
        Get
            Return _RequiereAutenticacion
        End Get
        Set(ByVal value As Boolean?)
            _RequiereAutenticacion = value
        End Set
    End Property
End Class
End Namespace
