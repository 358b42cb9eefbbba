' Reads database settings from DBConfig.xml in the current working directory as soon as an
' instance is built. The constructor loads the file, then LoadFile copies each recognised child of
' the root Config element into a property. The connection string is decrypted before it is stored,
' and Base is split into a list. A missing file or malformed XML makes the constructor throw.
Namespace Configuration
Public Class DBConfig
    Private _xmld As New System.Xml.XmlDocument

    Public Sub New()
        _xmld.Load("DBConfig.xml")

        LoadFile()
    End Sub

    Private Sub LoadFile()
        Dim cfgsNodes As System.Xml.XmlNodeList
        ' Only a root element named Config matches, and children with other names are skipped. A
        ' repeated element overwrites the earlier value, except Base, which appends.
        cfgsNodes = _xmld.SelectNodes("/Config")
        Dim nodo As System.Xml.XmlNode
        Dim nodoHijo As System.Xml.XmlNode
        For Each nodo In cfgsNodes
            For Each nodoHijo In nodo.ChildNodes
                Select Case nodoHijo.Name
                    Case "ConnectionString"

                        Dim cript As New Eniac.Ayudantes.Criptografia()
                        Me.ConnectionString = cript.DecryptString128Bit(nodoHijo.InnerText, "clave")
                    Case "Base"
                        ' Each semicolon-separated name becomes one entry, so "a;b" adds two items
                        ' and a trailing semicolon adds an empty string.
                        For Each b As String In nodoHijo.InnerText.Split(";"c)
                            Me.Base.Add(b)
                        Next
                    Case "Path"
                        Me.Path = nodoHijo.InnerText
                    Case "PathCopia"
                        Me.PathCopia = nodoHijo.InnerText
                End Select
            Next
        Next
    End Sub


    Private _connectionString As String
    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
        End Set
    End Property


    Private _base As List(Of String)
    Public Property Base() As List(Of String)
        Get
            ' Created lazily so LoadFile can call Add without initialising the list first.
            If _base Is Nothing Then
                _base = New List(Of String)
            End If
            Return _base
        End Get
        Set(ByVal value As List(Of String))
            _base = value
        End Set
    End Property

    Private _path As String
    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    Private _pathCopia As String
    Public Property PathCopia() As String
        Get
            Return _pathCopia
        End Get
        Set(ByVal value As String)
            _pathCopia = value
        End Set
    End Property

End Class
End Namespace
