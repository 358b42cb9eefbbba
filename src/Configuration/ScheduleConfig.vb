' Reads a scheduling window and per-weekday flags from ScheduleConfig.xml in the current working
' directory when an instance is constructed. LoadFile looks only at a root element named
' ScheduleDT and copies each recognised child into a typed property, parsing integers and
' booleans. Absent elements leave their property at 0 or False, so a weekday that is not listed
' reads as False. Unknown elements are ignored, and unparsable text makes the constructor throw.
' The code only stores these values and does not interpret them as hours, minutes or milliseconds.
Namespace Configuration
Public Class ScheduleConfig
    Private _xmld As New System.Xml.XmlDocument

    Public Sub New()
        _xmld.Load("ScheduleConfig.xml")

        LoadFile()
    End Sub

    Private Sub LoadFile()

        Dim cfgsNodes As System.Xml.XmlNodeList
        ' The relative path is evaluated from the document node, so it matches the root element
        ' only if that element is named ScheduleDT. Otherwise nothing is loaded and no error is
        ' raised.
        cfgsNodes = _xmld.SelectNodes("ScheduleDT")
        Dim nodo As System.Xml.XmlNode
        Dim nodoHijo As System.Xml.XmlNode
        For Each nodo In cfgsNodes
            ' Enumerating an XmlNode yields its child nodes, the same as ChildNodes.
            For Each nodoHijo In nodo
                Select Case nodoHijo.Name
                    Case "TimeFrom"
                        ' Integer.Parse rejects decimals and blanks, so "8.5" or an empty element
                        ' throws a FormatException.
                        Me.TimeFrom = Integer.Parse(nodoHijo.InnerText)
                    Case "TimeTo"
                        Me.TimeTo = Integer.Parse(nodoHijo.InnerText)
                    Case "Frequence"
                        Me.Frequence = Integer.Parse(nodoHijo.InnerText)
                    Case "Sunday"
                        ' Boolean.Parse accepts only True or False, ignoring case and surrounding
                        ' spaces, so "1" or "yes" throws.
                        Me.SundayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Monday"
                        Me.MondayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Tuesday"
                        Me.TuesdayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Wednesday"
                        Me.WednesdayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Thursday"
                        Me.ThursdayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Friday"
                        Me.FridayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "Saturday"
                        Me.SaturdayEjec = Boolean.Parse(nodoHijo.InnerText)
                    Case "ThreadSleep"
                        ' A repeated element overwrites the earlier value, because each case
                        ' assigns rather than accumulates.
                        Me.ThreadSleep = Integer.Parse(nodoHijo.InnerText)

                End Select
            Next
        Next

    End Sub

    Private _timeFrom As Integer
    Public Property TimeFrom() As Integer
        Get
            Return _timeFrom
        End Get
        Set(ByVal value As Integer)
            _timeFrom = value
        End Set
    End Property

    Private _timeTo As Integer
    Public Property TimeTo() As Integer
        Get
            Return _timeTo
        End Get
        Set(ByVal value As Integer)
            _timeTo = value
        End Set
    End Property

    Private _frequence As Integer
    ''' <summary>
    ''' Stored as read with no range check, so zero or negative values pass through.
    ''' </summary>
    Public Property Frequence() As Integer
        Get
            Return _frequence
        End Get
        Set(ByVal value As Integer)
            _frequence = value
        End Set

    End Property

    Private _threadSleep As Integer
    Public Property ThreadSleep() As Integer
        Get
            Return _threadSleep
        End Get
        Set(ByVal value As Integer)
            _threadSleep = value
        End Set
    End Property

    ''' <summary>
    ''' Seven independent flags, one per weekday, each False unless its element is present and
    ''' parses as True.
    ''' </summary>
    Private _sundayEjec As Boolean
    Public Property SundayEjec() As Boolean
        Get
            Return _sundayEjec
        End Get
        Set(ByVal value As Boolean)
            _sundayEjec = value
        End Set
    End Property


    Private _mondayEjec As Boolean
    Public Property MondayEjec() As Boolean
        Get
            Return _mondayEjec
        End Get
        Set(ByVal value As Boolean)
            _mondayEjec = value
        End Set
    End Property

    Private _tuesdayEjec As Boolean
    Public Property TuesdayEjec() As Boolean
        Get
            Return _tuesdayEjec
        End Get
        Set(ByVal value As Boolean)
            _tuesdayEjec = value
        End Set
    End Property

    Private _wednesdayEjec As Boolean
    Public Property WednesdayEjec() As Boolean
        Get
            Return _wednesdayEjec
        End Get
        Set(ByVal value As Boolean)
            _wednesdayEjec = value
        End Set
    End Property

    Private _thursdayEjec As Boolean
    Public Property ThursdayEjec() As Boolean
        Get
            Return _thursdayEjec
        End Get
        Set(ByVal value As Boolean)
            _thursdayEjec = value
        End Set
    End Property

    Private _fridayEjec As Boolean
    Public Property FridayEjec() As Boolean
        Get
            Return _fridayEjec
        End Get
        Set(ByVal value As Boolean)
            _fridayEjec = value
        End Set
    End Property

    Private _saturdayEjec As Boolean
    Public Property SaturdayEjec() As Boolean
        Get
            Return _saturdayEjec
        End Get
        Set(ByVal value As Boolean)
            _saturdayEjec = value
        End Set
    End Property
End Class
End Namespace
