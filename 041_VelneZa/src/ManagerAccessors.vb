Imports System.Runtime.CompilerServices
Imports Common.Data.XML

''' <summary>
''' The accessor form get_X(name) / set_X(name, value) of Manager's field properties, as
''' GlobalSearch, HelpLink and ResultSet call them.
''' </summary>
Friend Module ManagerAccessors
    ''' <summary>
    ''' Each accessor forwards to the parameterized property of the same name on Manager, so a
    ''' caller can write xml.get_ValNum("memid") as an instance call and get back exactly what
    ''' ValNum("memid") returns.
    ''' </summary>
    <Extension> Function get_ValNum(m As Manager, name As String) As Long
        Return m.ValNum(name)
    End Function
    ''' <summary>
    ''' The setters write through the same property the matching getter reads, so set_ValNum(m,
    ''' "action", 2) followed by get_ValNum(m, "action") goes through ValNum both times.
    ''' </summary>
    <Extension> Sub set_ValNum(m As Manager, name As String, value As Long)
        m.ValNum(name) = value
    End Sub
    ''' <summary>
    ''' ValInt, Value and ValXml get only a read accessor in this module.
    ''' </summary>
    <Extension> Function get_ValInt(m As Manager, name As String) As Integer
        Return m.ValInt(name)
    End Function
    <Extension> Function get_ValStr(m As Manager, name As String) As String
        Return m.ValStr(name)
    End Function
    <Extension> Sub set_ValStr(m As Manager, name As String, value As String)
        m.ValStr(name) = value
    End Sub
    <Extension> Function get_ValBool(m As Manager, name As String) As Boolean
        Return m.ValBool(name)
    End Function
    <Extension> Sub set_ValBool(m As Manager, name As String, value As Boolean)
        m.ValBool(name) = value
    End Sub
    <Extension> Function get_ValDate(m As Manager, name As String) As DateTime
        Return m.ValDate(name)
    End Function
    <Extension> Sub set_ValDate(m As Manager, name As String, value As DateTime)
        m.ValDate(name) = value
    End Sub
    <Extension> Function get_Value(m As Manager, name As String) As String
        Return m.Value(name)
    End Function
    <Extension> Function get_ValXml(m As Manager, name As String) As String
        Return m.ValXml(name)
    End Function
End Module
