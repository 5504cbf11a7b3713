' Represents one server downtime window built from XML: ServerDownTimeFromXml reads the ID, Start,
' End, Information and IsUpdate child elements through the shared parsers. Any missing element or
' bad value throws to the caller.
Imports System.Xml

Public Class ServerDownTime

    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Private _StartTime As DateTime
    Public Property StartTime() As DateTime
        Get
            Return _StartTime
        End Get
        Set(ByVal value As DateTime)
            _StartTime = value
        End Set
    End Property

    Private _EndTime As DateTime
    Public Property EndTime() As DateTime
        Get
            Return _EndTime
        End Get
        Set(ByVal value As DateTime)
            _EndTime = value
        End Set
    End Property

    Private _Information As String
    Public Property Information() As String
        Get
            Return _Information
        End Get
        Set(ByVal value As String)
            _Information = value
        End Set
    End Property

    Private _IsUpdate As Boolean
    Public Property IsUpdate() As Boolean
        Get
            Return _IsUpdate
        End Get
        Set(ByVal value As Boolean)
            _IsUpdate = value
        End Set
    End Property


    Public Shared Function ParseBool(ByVal s As String) As Boolean
        ' Only "1" and "0" are accepted; anything else, even "true", throws FormatException.
        If s = "1" Then Return True
        If s = "0" Then Return False
        Throw (New FormatException("Wrong boolean format: " & s))
    End Function

    Public Shared Function ParseDateTime(ByVal s As String) As DateTime
        ' Nothing or fewer than 19 characters yields Nothing, i.e. DateTime.MinValue.
        If s Is Nothing OrElse s.Length < 19 Then Return Nothing
        ' Fields sit at fixed offsets of a yyyy-MM-dd HH:mm:ss layout, separators unchecked; the
        ' text from index 19 is the source's offset in whole hours.
        Dim year As Integer = Int32.Parse(s.Substring(0, 4))
        Dim month As Integer = Int32.Parse(s.Substring(5, 2))
        Dim day As Integer = Int32.Parse(s.Substring(8, 2))
        Dim hour As Integer = Int32.Parse(s.Substring(11, 2))
        Dim minute As Integer = Int32.Parse(s.Substring(14, 2))
        Dim sec As Integer = Int32.Parse(s.Substring(17, 2))
        ' Example: suffix "+2" on a machine at +1 gives tzoffset -1, so 14:00 becomes 13:00; an
        ' empty suffix throws and local offset minutes are ignored.
        Dim tzoffset As Integer = DateTimeOffset.Now.Offset.Hours - Int32.Parse(s.Substring(19)) 'normalize to local time

        Dim t As DateTime = New DateTime(year, month, day, hour, minute, sec)

        ' Kind stays Unspecified, so the value carries no zone marker.
        t = DateTime.SpecifyKind(t, DateTimeKind.Unspecified).AddHours(tzoffset)
        Return t
    End Function

    Public Shared Function ServerDownTimeFromXml(ByVal x As XmlNode) As ServerDownTime
        Dim dt As New ServerDownTime
        dt.ID = Int32.Parse(x.Item("ID").InnerText)
        dt.StartTime = ParseDateTime(x.Item("Start").InnerText)
        dt.EndTime = ParseDateTime(x.Item("End").InnerText)
        dt.Information = x.Item("Information").InnerText
        dt.IsUpdate = ParseBool(x.Item("IsUpdate").InnerText)
        Return dt
    End Function

End Class
