' Keeps a network logo image as a file in an application subfolder of the roaming application-data
' folder. The singleton Instance sets the shared file path on first access, and every save goes to
' that path. InitFromXml reads a Base64 PNG from the "logo" table of a reply and writes it to the
' file. The older path deletes the file, requests the logo from the server with an action-1
' request, and saves the decoded image.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Common.Data
Imports VelneZa.ServerObject

Public Class SipNetworkLogo
  Private Shared _Logo As SipNetworkLogo
  Public Const NETWORK_LOGO As String = "networklogo.png"
  Public Shared _filepath As String

  ''' <summary>
  ''' _filepath is only set here, on first access, so the path is known only after Instance has been
  ''' read at least once.
  ''' </summary>
  Public Shared ReadOnly Property Instance() As SipNetworkLogo
    Get
      If (_Logo Is Nothing) Then
        _Logo = New SipNetworkLogo
        _filepath = String.Format("{0}\{1}\{2}", System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "WeldaBex", NETWORK_LOGO)
      End If
      Return _Logo
    End Get
  End Property

  Public ReadOnly Property NetworkLogoFilePath As String
    Get
      Return _filepath
    End Get
  End Property

  ''' <summary>
  ''' Any failure, such as a missing folder, is swallowed and leaves an existing logo file as it
  ''' was; no logo in the reply writes nothing.
  ''' </summary>
  Public Sub InitFromXml(xml As Common.Data.XML.Manager)
    Try
      Using img As Image = GetPicFromRes(xml)
        If img IsNot Nothing Then
          img.Save(_filepath)
        End If
      End Using
    Catch exc As Exception
    End Try
  End Sub

  Private Function GetPicFromRes(x As Common.Data.XML.Manager) As Image
    Dim imgstr As String = ""
    ' Only the first row of the "logo" table is used; a missing table or row leaves the text
    ' empty, and TxtToImg then returns Nothing.
    If x.IsValid AndAlso x.SetTable("logo") Then
      If x.Next() Then
        imgstr = x.ValStr("logo")
      End If
    End If

    Return TxtToImg(imgstr)
  End Function

  Private Function GetLogoXml(usr As User.Model) As String
    Dim x As New Common.Data.XML.Manager

    x.AddTable("info")
    x.AddNew()
    x.ValNum("action") = 1

    Return x.Source
  End Function

  Private Function SetLogoXml(usr As User.Model, logoStr As String) As String
    Dim x As New Common.Data.XML.Manager

    x.AddTable("info")
    x.AddNew()
    x.ValNum("action") = 2
    x.ValStr("logo") = logoStr

    Return x.Source
  End Function

  Private Function ImgToTxt(img As Image) As String
    Using memstr As New MemoryStream
      img.Save(memstr, ImageFormat.Png)

      Return Convert.ToBase64String(memstr.ToArray)
    End Using
  End Function

  ''' <summary>
  ''' Returns Nothing for empty text, bad Base64 or undecodable image data.
  ''' </summary>
  Private Function TxtToImg(txt As String) As Image
    If String.IsNullOrEmpty(txt) = True Then
      Return Nothing
    Else
      Try
        Dim b() As Byte

        b = Convert.FromBase64String(txt)
        Using ms2 As New MemoryStream()
          ms2.Write(b, 0, b.Count())
          ms2.Position = 0
          Using img As Image = Image.FromStream(ms2)

            ' Image.FromStream needs its stream for the image's whole life, so the clone lets both
            ' the stream and the original be disposed here.
            Return CType(img.Clone(), Image)
          End Using
        End Using
      Catch exc As Exception
        Return Nothing
      End Try
    End If
  End Function

  Public Sub Init_Obolete(usr As VelneZa.User.Model)
    Try
      ' The old file is deleted before the request, so a failed request leaves no logo file at
      ' all.
      If File.Exists(_filepath) = True Then
        File.Delete(_filepath)
      End If
      GetNewLogo_Obsolete(usr)
    Catch exc As Exception
    End Try
  End Sub

  Private Sub GetNewLogo_Obsolete(usr As VelneZa.User.Model)
    Dim img As Image = Nothing
    Dim resStr As String = ""
    Dim reqStr As String

    reqStr = GetLogoXml(usr)
    Try
      If SimpleInterface.ExecuteProcess(ServerObject.Type.GetNetworkLogo, reqStr, resStr, 0, False, False) Then
        img = GetPicFromRes_Obsolete(resStr)
        If img IsNot Nothing Then
          img.Save(_filepath)
        End If
      End If
    Catch exc As Exception
    Finally
      ' The decoded image is disposed on every path, including after a failed save.
      If img IsNot Nothing Then
        img.Dispose()
      End If
    End Try
  End Sub

  Public Function GetPicFromRes_Obsolete(resStr As String) As Image
    Dim x As New Common.Data.XML.Manager(resStr)

    Return GetPicFromRes(x)
  End Function

End Class
