' Holds one classification entry. It has its tree position (Id, ParId, Level, child ids), display
' text, Type flags and fifteen code parts C1–C15, where "-" marks an unset string part and -1 an
' unset number. From these parts it builds a plain or formatted key, a short display name, and a
' lookup link whose template is chosen by the Type flags. GetKey and GetShortName stop at the
' first unset part, so a value after a gap does not appear in their output. Equality compares only
' the code parts, never Id, Text or Level.
Imports System.Text

Public Class IPCItem
    Public Id As Int32 = 0
    Public ParId As Int32 = 0
    Public Text As String = ""
    Public Type As IPCItemType = IPCItemType.IPC
    Public ChildTypes As IPCItemType
    Public C1 As String = "-"
    Public C2 As Int16 = -1
    Public C3 As String = "-"
    Public C4 As Int16 = -1
    Public C5 As String = "-"
    Public C6 As String = "-"
    Public C7 As Int16 = -1
    Public C8 As String = "-"
    Public C9 As Int16 = -1
    Public C10 As String = "-"
    Public C11 As Int16 = -1
    Public C12 As String = "-"
    Public C13 As Int16 = -1
    Public C14 As String = "-"
    Public C15 As String = "-"
    Public Level As Int16 = -1
    ''' <summary>
    ''' Holds the Int32 ids of child entries as filled by FileIPCDataReader; each instance gets its
    ''' own list.
    ''' </summary>
    Public ChildList As New System.Collections.Generic.List(Of Integer)

    Public Sub New()

    End Sub
    ''' <summary>
    ''' A non-empty c must hold at least 15 elements in C1..C15 order, with numbers at indexes 1, 3,
    ''' 6, 8, 10 and 12 and strings elsewhere. Fewer elements throw IndexOutOfRangeException and an
    ''' element that cannot be converted throws InvalidCastException. An empty array leaves every
    ''' part unset.
    ''' </summary>
    Public Sub New(ByVal inId As Int32, ByVal inParId As Int32, ByVal inText As String, ByVal inType As IPCItemType, ByVal c() As Object)
        Id = inId
        ParId = inParId
        Text = inText
        Type = inType
        If c.Length > 0 Then
            C1 = CType(c(0), String)
            C2 = CType(c(1), Int16)
            C3 = CType(c(2), String)
            C4 = CType(c(3), Int16)
            C5 = CType(c(4), String)
            C6 = CType(c(5), String)
            C7 = CType(c(6), Int16)
            C8 = CType(c(7), String)
            C9 = CType(c(8), Int16)
            C10 = CType(c(9), String)
            C11 = CType(c(10), Int16)
            C12 = CType(c(11), String)
            C13 = CType(c(12), Int16)
            C14 = CType(c(13), String)
            C15 = CType(c(14), String)
        End If
    End Sub

    Public Function GetKey() As String
        Return GetKey(False)
    End Function

    ''' <summary>
    ''' Walks C1..C15 in order, appending each part until the first unset one. For example, with
    ''' C1="H", C2=1, C3="M", C4=2, C5="26" and C6 unset, the plain key is "H1M2/26" and the
    ''' formatted key is "H01M 2/26".
    ''' </summary>
    Public Function GetKey(ByVal formatted As Boolean) As String
        Dim result As String = ""
        For i As Integer = 1 To 15
            Dim part As String = ""
            If i = 2 Or i = 4 Or i = 7 Or i = 9 Or i = 11 Or i = 13 Then
                Dim row As Integer = -1
                If i = 2 Then row = C2
                If i = 4 Then row = C4
                If i = 7 Then row = C7
                If i = 9 Then row = C9
                If i = 11 Then row = C11
                If i = 13 Then row = C13
                ' And binds tighter than Or, so this reads row = -1 Or ((i = 2 Or i = 4) And row =
                ' 0): any -1 ends the key, and C2 or C4 also end it at 0.
                If row = -1 Or (i = 2 Or i = 4) And row = 0 Then Exit For
                part = row.ToString
            Else
                Dim prt As String = ""
                If i = 1 Then prt = C1
                If i = 3 Then prt = C3
                If i = 5 Then prt = C5
                If i = 6 Then prt = C6
                If i = 8 Then prt = C8
                If i = 10 Then prt = C10
                If i = 12 Then prt = C12
                If i = 14 Then prt = C14
                If i = 15 Then prt = C15
                ' An empty string ends the key just like the "-" placeholder does.
                If prt = "-" Or prt = "" Then Exit For
                part = prt
            End If
            ' C5 is padded to two digits in both modes and C2 only in formatted mode, so C5 "5"
            ' becomes "05", while C2 = 1 becomes "01" only when formatted.
            If (i = 5 Or (i = 2 And formatted)) AndAlso part.Length < 2 Then part = StrDup(2 - part.Length, "0") + part
            ' Separators go before their part, so they appear only when that part exists; the "/"
            ' before C5 is used in both modes.
            If formatted Then
                If i = 4 Then result += " "
                If i = 5 Then result += "/"
                If i = 7 Then result += " "
                If i = 9 Then result += " "
                If i = 10 Then result += " "
                If i = 11 Then result += " "
                If i = 12 Then result += " "
                If i = 14 Then result += " "
            Else
                If i = 5 Then result += "/"
            End If

            result += part
        Next
        Return result
    End Function

    ''' <summary>
    ''' The IPC bit is tested first, so an item with both the IPC and ECLA bits gets the depatisLink
    ''' form, and one with neither gets "". For IPC, C1="H", C2=1, C3="M", C4=2 and C5="26" give
    ''' "H01M" + "0002" + "260000" = "H01M0002260000".
    ''' </summary>
    Public Function GetLink(Optional ByVal lng As String = "EN") As String
        If (Type And IPCSelect.IPCItemType.IPC) = IPCSelect.IPCItemType.IPC Then
            Dim str As New StringBuilder("")
            str.Append(C1)
            If C2 <> -1 Then str.Append(FillWithZeros(C2.ToString, 2, True))
            If C3 <> "-" Then str.Append(C3)
            If C4 <> -1 Then str.Append(FillWithZeros(C4, 4, True))
            ' C5 is padded on the right to six characters, so "26" becomes "260000"; a C5 longer
            ' than six characters makes FillWithZeros throw.
            If C5 <> "-" Then str.Append(FillWithZeros(C5, 6, False))

            Dim link As String = IPCSelect.IPCItem.depatisLink

            ' Replace swaps every occurrence of the placeholder, and the template contains it
            ' twice.
            link = link.Replace("%DEPATISNO%", str.ToString)
            link = link.Replace("%LNG%", lng)

            Return link
        ElseIf (Type And IPCSelect.IPCItemType.ECLA) = IPCSelect.IPCItemType.ECLA Then
            Dim str As New StringBuilder("")
            str.Append(C1)
            If C2 <> -1 Then str.Append(FillWithZeros(C2.ToString, 2, True))
            str.Append(ReturnEmptyIfNull(C3))
            str.Append(ReturnEmptyIfminusOne(C4))
            If C5 <> "-" Then
                str.Append("/")
                ' C5 must be integer text here, because CType to Integer throws on anything else;
                ' the conversion also drops leading zeros, so "05" is appended as "5".
                str.Append(ReturnEmptyIfminusOne(CType(C5, Integer)))
                str.Append(ReturnEmptyIfNull(C6))
                str.Append(ReturnEmptyIfminusOne(C7))
                str.Append(ReturnEmptyIfNull(C8))
                str.Append(ReturnEmptyIfminusOne(C9))
                str.Append(ReturnEmptyIfNull(C10))
                str.Append(ReturnEmptyIfminusOne(C11))
                str.Append(ReturnEmptyIfNull(C12))
                str.Append(ReturnEmptyIfminusOne(C13))
                str.Append(ReturnEmptyIfNull(C14))
                str.Append(ReturnEmptyIfNull(C15))
            End If

            Dim link As String = IPCSelect.IPCItem.espacenet

            link = link.Replace("%ECLANO%", str.ToString)
            link = link.Replace("%LNG%", lng)

            Return link
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Pads str with zeros up to cnt characters, for example ("7", 2, True) gives "07" and ("26",
    ''' 6, False) gives "260000". It throws InvalidOperationException when str is already longer
    ''' than cnt.
    ''' </summary>
    Protected Function FillWithZeros(ByVal str As String, ByVal cnt As Integer, ByVal fillFromLeft As Boolean) As String
        Dim numberOfZerosToAdd As Integer = cnt - str.Length
        If numberOfZerosToAdd < 0 Then
            Throw New InvalidOperationException("String " + str + " is Int64er than " + cnt.ToString)
        End If
        Dim result As String = str
        For i As Integer = 1 To numberOfZerosToAdd
            If fillFromLeft Then
                result = "0" + result
            Else
                result += "0"
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Only the code parts return to their unset placeholders; Id, ParId, Text, Type, Level and
    ''' ChildList keep their values.
    ''' </summary>
    Public Sub Reset()
        C1 = "-"
        C2 = -1
        C3 = "-"
        C4 = -1
        C5 = "-"
        C6 = "-"
        C7 = -1
        C8 = "-"
        C9 = -1
        C10 = "-"
        C11 = -1
        C12 = "-"
        C13 = -1
        C14 = "-"
        C15 = "-"
    End Sub
    
    ' Link Fomrat of IPC: http://depatisnet.dpma.de/ipc/ipc.do?s=H01M0002260000&l=EN#H01M0002260000
    Private Const depatisLink As String = "http://depatisnet.dpma.de/ipc/ipc.do?s=%DEPATISNO%&l=%LNG%#%DEPATISNO%"
    Private Const espacenet As String = "http://worldwide.espacenet.com/eclasrch?classification=ecla&locale=%LNG%_EP&ECLA=%ECLANO%"
    ''' <summary>
    ''' Null, empty and the "-" placeholder all produce "", so unset parts add nothing to the ECLA
    ''' link.
    ''' </summary>
    Protected Function ReturnEmptyIfNull(ByVal str As String) As String
        If String.IsNullOrEmpty(str) OrElse str = "-" Then Return ""
        Return str
    End Function

    Protected Function ReturnEmptyIfminusOne(ByVal i As Integer) As String
        If i = -1 Then Return ""
        Return i.ToString
    End Function


    ''' <summary>
    ''' Each part is appended only while all earlier parts are set, so the name stops at the first
    ''' gap. C2, C4 and C5 are padded to two digits and later parts are not; for example,
    ''' H,1,M,2,"26" gives "H01M 02/26".
    ''' </summary>
    Public Function GetShortName() As String
        Dim sb As New StringBuilder
        sb.Append(C1)
        If C2 <> -1 Then
            sb.Append(C2.ToString.PadLeft(2, "0"c))
            If Not C3.Equals("-") Then
                sb.Append(C3)
                If C4 <> -1 Then
                    sb.Append(" "c)
                    sb.Append(C4.ToString.PadLeft(2, "0"c))
                    If Not C5.Equals("-") Then
                        sb.Append("/"c)
                        sb.Append(C5.ToString.PadLeft(2, "0"c))
                        If Not C6.Equals("-") Then
                            sb.Append(C6)
                            If C7 <> -1 Then
                                sb.Append(" "c)
                                sb.Append(C7)
                                If Not C8.Equals("-") Then
                                    sb.Append(C8)
                                    If C9 <> -1 Then
                                        sb.Append(C9)
                                        If Not C10.Equals("-") Then
                                            sb.Append(C10)
                                            If C11 <> -1 Then
                                                sb.Append(C11)
                                                If Not C12.Equals("-") Then
                                                    sb.Append(C12)
                                                    If C13 <> -1 Then
                                                        sb.Append(C13)
                                                        If Not C14.Equals("-") Then
                                                            sb.Append(C14)
                                                            If Not C15.Equals("-") Then
                                                                sb.Append(C15)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return sb.ToString
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim protoItem As IPCItem = TryCast(obj, IPCItem)
        ' Returns False when obj is Nothing or is not an IPCItem.
        Return protoItem IsNot Nothing AndAlso Compare(protoItem)
    End Function

    Public Function Compare(ByVal protoItem As IPCItem) As Boolean
        ' All fifteen parts must match exactly, with one exception: a C5 of "00" also matches an
        ' unset C5 on protoItem, but not the other way round, so a.Compare(b) and b.Compare(a) can
        ' differ.
        If _
            C1 = protoItem.C1 _
            AndAlso C2 = protoItem.C2 _
            AndAlso C3 = protoItem.C3 _
            AndAlso C4 = protoItem.C4 _
            AndAlso (C5 = protoItem.C5 OrElse (C5 = "00" And protoItem.C5 = "-")) _
            AndAlso C6 = protoItem.C6 _
            AndAlso C7 = protoItem.C7 _
            AndAlso C8 = protoItem.C8 _
            AndAlso C9 = protoItem.C9 _
            AndAlso C10 = protoItem.C10 _
            AndAlso C11 = protoItem.C11 _
            AndAlso C12 = protoItem.C12 _
            AndAlso C13 = protoItem.C13 _
            AndAlso C14 = protoItem.C14 _
            AndAlso C15 = protoItem.C15 _
            Then
            Return True
        End If
        Return False
    End Function
End Class
