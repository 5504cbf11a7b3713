''' <summary>
''' The application data a box or a link end shows. Text fields start empty, never Nothing.
''' </summary>
Friend Class MemberInfo
    Public appcc As String = ""
    Public appno As String = ""
    Public appkd As String = ""
    Public filed As Date
    Public title As String = ""
    Public name As String = ""

    Public Sub CopyFrom(ByVal other As MemberInfo)
        appcc = other.appcc
        appno = other.appno
        appkd = other.appkd
        filed = other.filed
        title = other.title
        name = other.name
    End Sub
End Class

''' <summary>
''' One family member with one of its priorities, as read from the family data. Boxes are keyed by
''' application (country and number), so the entries of one application share a box.
''' </summary>
Friend Class FDBox
    Public id As String = ""
    Public mi As New MemberInfo
    Public docId As String = ""
    Public cc As String = ""
    Public docno As String = ""
    Public kd As String = ""
    Public memid As Integer
    Public rs As Integer
    Public priocc As String = ""
    Public priono As String = ""
    Public priofiled As Date
    ''' <summary>
    ''' Legal status per designated state (EP members), kept sorted.
    ''' </summary>
    Public dsgcntrs As New List(Of DesignatedCountry)

    Public Sub buildId()
        id = mi.appcc & mi.appno
    End Sub

    ''' <summary>
    ''' Designated states whose status is granted (3, 4).
    ''' </summary>
    Public ReadOnly Property dsgcntrsgrnt As String
        Get
            Return CountryList(3, 4)
        End Get
    End Property

    ''' <summary>
    ''' Designated states whose status is dead (5, 8).
    ''' </summary>
    Public ReadOnly Property dsgcntrsdead As String
        Get
            Return CountryList(5, 8)
        End Get
    End Property

    ''' <summary>
    ''' Designated states without a legal status (0, 6).
    ''' </summary>
    Public ReadOnly Property dsgcntrsNORS As String
        Get
            Return CountryList(0, 6)
        End Get
    End Property

    Private Function CountryList(ByVal ParamArray statuses() As Long) As String
        Return String.Join(", ", dsgcntrs.Where(Function(d) statuses.Contains(d.rs)).Select(Function(d) d.cc).Distinct())
    End Function
End Class

''' <summary>
''' A link between two boxes, from the priority (or parent) application to the application that
''' claims it. Ids are box ids.
''' </summary>
Friend Class BoxLink
    Public fromId As String = ""
    Public toId As String = ""
    Public fromMi As New MemberInfo
    Public toMi As New MemberInfo
    Public text As String = ""
    Public c As IxsaLix.Color
    Public typ As Long
    Public arrow As MindFusion.Diagramming.DiagramLink

    Public Sub buildFromid()
        fromId = fromMi.appcc & fromMi.appno
    End Sub

    Public Sub buildToId()
        toId = toMi.appcc & toMi.appno
    End Sub

    Public ReadOnly Property UniqueId As String
        Get
            Return fromId & "->" & toId
        End Get
    End Property

    Public ReadOnly Property reverseUniqueId As String
        Get
            Return toId & "->" & fromId
        End Get
    End Property
End Class

''' <summary>
''' A box with the boxes that link into it, used to tell direct sources from indirect ones.
''' </summary>
Friend Class LinkObject
    Public id As String = ""
    Public mi As New MemberInfo
    Private _froms As New Dictionary(Of String, LinkObject)

    Public Sub AddFrom(ByVal source As LinkObject)
        If Not _froms.ContainsKey(source.id) Then _froms.Add(source.id, source)
    End Sub

    ''' <summary>
    ''' A source is indirect when it also reaches this box through another of its sources, e.g. P
    ''' with P -> A -> B and P -> B is indirect for B; all others are direct.
    ''' </summary>
    Public Sub splitFroms(ByRef direct As Dictionary(Of String, LinkObject), ByRef indirect As Dictionary(Of String, LinkObject))
        direct = New Dictionary(Of String, LinkObject)
        indirect = New Dictionary(Of String, LinkObject)
        For Each src As LinkObject In _froms.Values
            Dim viaOther As Boolean = False
            For Each other As LinkObject In _froms.Values
                If other IsNot src AndAlso other.Reaches(src.id, New HashSet(Of String)) Then viaOther = True
            Next
            If viaOther Then indirect.Add(src.id, src) Else direct.Add(src.id, src)
        Next
    End Sub

    ''' <summary>
    ''' True when the box id is among this box's sources or theirs, at any depth.
    ''' </summary>
    Private Function Reaches(ByVal targetId As String, ByVal seen As HashSet(Of String)) As Boolean
        If Not seen.Add(id) Then Return False
        For Each src As LinkObject In _froms.Values
            If src.id = targetId OrElse src.Reaches(targetId, seen) Then Return True
        Next
        Return False
    End Function
End Class

''' <summary>
''' A designated state of an EP member with its legal status; sorted by country, then status.
''' </summary>
Friend Class DesignatedCountry
    Implements IComparable(Of DesignatedCountry)

    Public cc As String
    Public rs As Long

    Public Sub New(ByVal inCc As String, ByVal inRs As Long)
        cc = inCc
        rs = inRs
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As DesignatedCountry = TryCast(obj, DesignatedCountry)
        Return other IsNot Nothing AndAlso other.cc = cc AndAlso other.rs = rs
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return (cc & "|" & rs).GetHashCode()
    End Function

    Public Function CompareTo(ByVal other As DesignatedCountry) As Integer Implements IComparable(Of DesignatedCountry).CompareTo
        Dim byCc As Integer = String.CompareOrdinal(cc, other.cc)
        If byCc <> 0 Then Return byCc
        Return rs.CompareTo(other.rs)
    End Function
End Class

''' <summary>
''' Font replacement for box texts; the builder creates one per pass and uses no member of it.
''' </summary>
Friend Class SubstituteFont
End Class

''' <summary>
''' A box of the chart with the id it was built for.
''' </summary>
Friend Class lstitmBox
    Public id As String
    Public bx As MindFusion.Diagramming.ShapeNode
End Class
