' Reflection helpers that copy objects and turn their properties and fields into name/value pairs
' and XML. Clone makes a shallow copy through MemberwiseClone. Clone2 builds a new instance and
' copies members one by one, reporting and skipping each member that fails. GetValueList collects
' every readable property and every field into a Hashtable; HasFieldValue and ToXML build on it.
' FromXML writes such XML back into an existing object, and ConvertValue picks each target type
' from the member's current value.
Imports System.Reflection
Imports System.Xml

Public Class Objects
  Public Shared Function Clone(ByVal inObject As Object) As Object
    Dim t As Type = inObject.[GetType]()
    ' InvokeMember finds the protected Object.MemberwiseClone even though the name is lowercased,
    ' because of IgnoreCase and NonPublic. The result shares all reference fields with the source.
    Dim flags As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.[Public] Or BindingFlags.[NonPublic] Or BindingFlags.InvokeMethod

    Return t.InvokeMember("memberwiseclone", flags, Nothing, inObject, Nothing)
  End Function

  Public Shared Function Clone2(ByVal inObject As Object) As Object
    Dim bFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.[Public] Or BindingFlags.[NonPublic]

    Dim srcType As Type = inObject.GetType()
    Dim props As PropertyInfo() = srcType.GetProperties(bFlags)
    Dim fields As FieldInfo() = srcType.GetFields(bFlags)

    ' Needs a public parameterless constructor. Activator throws outside the Try blocks otherwise,
    ' so the exception reaches the caller.
    Dim dstObject As Object = Activator.CreateInstance(srcType)
    Dim dstType As Type = dstObject.GetType()

    Dim origValue As Object

    ' Indexed properties fail in GetValue with no arguments; the Catch reports them and moves on.
    For Each prop As PropertyInfo In props
      Try
        If prop.CanRead Then
          Dim dstProp As PropertyInfo = dstType.GetProperty(prop.Name, bFlags)

          If (Not dstProp Is Nothing) AndAlso dstProp.CanWrite Then
            origValue = prop.GetValue(inObject, Nothing)

            ' Nothing values are not copied, so those members keep whatever the constructor set.
            If origValue IsNot Nothing Then
              dstProp.SetValue(dstObject, origValue, Nothing)
            End If
          End If
        End If
      Catch ex As Exception
        Common.Diagnostics.ErrorReporting.ReportError(ex)
        Continue For
      End Try
    Next

    ' Fields are copied after properties, so a field value overwrites whatever a property setter
    ' wrote to it. GetFields does not return private fields declared in base types.
    For Each field As FieldInfo In fields
      Try
        origValue = field.GetValue(inObject)
        If origValue IsNot Nothing Then
          dstObject.GetType().GetField(field.Name, bFlags).SetValue(dstObject, origValue)
        End If
      Catch ex As Exception
        Common.Diagnostics.ErrorReporting.ReportError(ex)
        Continue For
      End Try
    Next

    Return dstObject
  End Function

  'checks null object
  Public Shared Function IsNullOrFieldValue(ByVal inObject As Object, ByVal inFieldName As String, ByVal inFieldValue As Object) As Boolean
    Dim fReturnValue As Boolean = False

    If inObject Is Nothing Then
      fReturnValue = True
    Else
      fReturnValue = HasFieldValue(inObject, inFieldName, inFieldValue)
    End If

    Return fReturnValue
  End Function
  'checks has field value, not null object
  Public Shared Function HasFieldValue(ByVal inObject As Object, ByVal inFieldName As String, ByVal inFieldValue As Object) As Boolean
    Dim fReturnValue As Boolean = False
    ' Compares names case-insensitively after trimming the requested name, and checks properties
    ' as well as fields. The value test uses Visual Basic's late-bound = on Object operands.
    For Each de As DictionaryEntry In Objects.GetValueList(inObject)
      If de.Key.ToString.ToLower.Equals(inFieldName.Trim.ToLower) Then
        If DirectCast(de.Value, ObjectAttribute).Value = inFieldValue Then
          fReturnValue = True
          Exit For
        End If

      End If
    Next
    Return fReturnValue
  End Function

  Public Class ObjectAttribute
    Public Name As String
    Public Value As Object
    Public isProperty As Boolean
  End Class

  ''' <summary>
  ''' Hashtable keys are case-sensitive, and Add throws if a member name occurs twice. A readable
  ''' indexed property makes GetValue throw here, and that exception is not caught.
  ''' </summary>
  Public Shared Function GetValueList(ByVal inObject As Object) As Hashtable
    Dim retlist As Hashtable = New Hashtable()

    Dim props As PropertyInfo()
    Dim fields As FieldInfo()

    Dim bFlags As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.[Public] Or BindingFlags.[NonPublic]

    Dim objAtt As ObjectAttribute

    Dim t As Type = inObject.[GetType]()
    props = t.GetProperties(bFlags)
    fields = t.GetFields(bFlags)

    For Each p As PropertyInfo In props
      If p.CanRead Then
        objAtt = New ObjectAttribute()
        objAtt.Name = p.Name
        objAtt.Value = p.GetValue(inObject, Nothing)
        objAtt.isProperty = True
        retlist.Add(p.Name, objAtt)
      End If
    Next

    For Each p As FieldInfo In fields
      objAtt = New ObjectAttribute()
      objAtt.Name = p.Name
      objAtt.Value = p.GetValue(inObject)
      objAtt.isProperty = False
      retlist.Add(p.Name, objAtt)
    Next

    Return retlist
  End Function

  ''' <summary>
  ''' Each member with a non-Nothing value becomes an element named after the member, with an
  ''' isProperty attribute. Element order follows the Hashtable's enumeration order. The text goes
  ''' through FormatToNonXML before it is appended.
  ''' </summary>
  Public Shared Function ToXML(ByVal iObject As Object) As String
    Dim klist As Hashtable = GetValueList(iObject)

    Dim retxml As String

    retxml = "<Object type='" + iObject.GetType().ToString() + "'>"

    For Each de As DictionaryEntry In klist
      If Not ((de.Key Is Nothing) Or (de.Value Is Nothing)) Then
        If CType(de.Value, ObjectAttribute).Value IsNot Nothing Then
          retxml += "<"
          retxml += de.Key
          retxml += " isProperty='" + CType(de.Value, ObjectAttribute).isProperty.ToString() + "'"
          retxml += ">"
          retxml += Common.Data.XML.Manager.FormatToNonXML(CType(de.Value, ObjectAttribute).Value.ToString())
          retxml += "</" + de.Key + ">"
        End If
      End If
    Next
    retxml += "</Object>"
    Return retxml

  End Function

  ''' <summary>
  ''' Updates inObject in place and returns it, or returns Nothing when inObject is Nothing or when
  ''' anything fails. Members set before a failure keep their new values. Members whose current
  ''' value is Nothing or of a type ConvertValue does not handle are left as they are.
  ''' </summary>
  Public Shared Function FromXML(ByVal inObject As Object, ByVal iXML As String) As Object
    Dim xoc As XmlDocument = New XmlDocument()
    Dim propType As Type
    Dim retObject As Object

    Dim bFlags As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.[Public] Or BindingFlags.[NonPublic]

    Dim newValue As Object

    Try

      If inObject IsNot Nothing Then
        propType = inObject.GetType()

        Dim xonlist As XmlNodeList

        ' Without a resolver, LoadXml does not fetch external resources such as a DTD.
        xoc.XmlResolver = Nothing
        xoc.LoadXml(iXML)

        ' The document element is the Object element itself, also after a leading XML declaration.
        xonlist = xoc.DocumentElement.ChildNodes
        For Each xon As XmlNode In xonlist
          ' Every child element must carry isProperty and name an existing member; otherwise the
          ' lookup throws and the Catch ends the whole load.
          If Convert.ToBoolean(xon.Attributes("isProperty").Value) Then
            newValue = ConvertValue(xon.InnerText, propType.GetProperty(xon.Name, bFlags).GetValue(inObject, Nothing))
            If newValue IsNot Nothing AndAlso propType.GetProperty(xon.Name, bFlags).CanWrite Then
              propType.GetProperty(xon.Name, bFlags).SetValue(inObject, newValue, Nothing)
            End If

          Else
            newValue = ConvertValue(xon.InnerText, propType.GetField(xon.Name, bFlags).GetValue(inObject))

            If newValue IsNot Nothing Then
              propType.GetField(xon.Name, bFlags).SetValue(inObject, newValue)
            End If
          End If
        Next
      End If
      retObject = inObject

    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      retObject = Nothing
    End Try
    Return retObject
  End Function

  ''' <summary>
  ''' The runtime type of the member's current value chooses the conversion. For example, a current
  ''' Int32 of 5 and the text "42" give 42. Any other type, such as Double or an enum, returns
  ''' Nothing, so the caller skips that member.
  ''' </summary>
  Private Shared Function ConvertValue(ByVal inValue As Object, ByVal inTargetValue As Object) As Object
    Dim retValue As Object = Nothing
    If TypeOf inTargetValue Is Int16 Then
      retValue = Convert.ToInt16(inValue)
    ElseIf TypeOf inTargetValue Is Int32 Then
      retValue = Convert.ToInt32(inValue)
    ElseIf TypeOf inTargetValue Is Int64 Then
      retValue = Convert.ToInt64(inValue)
    ElseIf TypeOf inTargetValue Is String Then
      retValue = inValue.ToString()
    ElseIf TypeOf inTargetValue Is Boolean Then
      retValue = Convert.ToBoolean(inValue)
    ElseIf TypeOf inTargetValue Is DateTime Then
      retValue = Convert.ToDateTime(inValue)

    End If

    Return retValue

  End Function

End Class
