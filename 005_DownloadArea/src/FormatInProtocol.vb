Imports DownloadArea.DownLoadCommon
Imports Common.Types
Imports Common.OS
Imports BELTETO.TXT
Imports BELTETO.Core.Riches
Imports BELTETO.Core.Utils

Partial Public Class FormatInProtocol

  ' formats EP and SexPat in html style for displaying inside the download res table (wright wrapper protocol format)
  Private Sub FormatEPAndSexPatProt(ByRef xmlMan As Common.xmlDownLoadProtocolManager, ByVal cc As String, ByVal pn As String, ByVal kd As String, ByVal inTime As String)
    With xmlMan
      ' The literal "unknown" means no availability time is known, so the download hint line is
      ' only written for a real time.
      If inTime <> "unknown" Then
        ' lidication or the info, that the document can be downloaded
        _prot.AddText("<i>" + CCountry(cc).Translate("can be downloaded - ") & formatDate(inTime) + "<br></i>")
      End If
    End With
  End Sub

  ' formats a country specific display protocol
  Private Sub FormatCCSpecificProt(ByVal xmlInfo As CDownloadData)
    With xmlInfo
      Dim flagShowCCSpecDetails As Boolean = False
      If _prot.length > 0 Then
        ' something has already been protocoled ... start a new line
        _prot.AddText("<br>")
      End If
      ' WIPO always gets the country-specific block. Other countries get it only when the
      ' original-language format for this detail has a different lngKey than the country's
      ' default format.
      Dim ccName As String = CCountry(xmlInfo.cc).Translate(2).ToUpper
      If ccName = "WIPO" Then
        flagShowCCSpecDetails = True
      Else
        Dim OriDetails As DownLoadArea.ClassFormats.STDDetails = CCountry(xmlInfo.cc).checkFormatOri(xmlInfo.detail)
        Dim defaultOri As DownLoadArea.ClassFormats.STDDetails = CCountry(xmlInfo.cc).defaultFormatOri
        If OriDetails.lngKey <> defaultOri.lngKey Then
          flagShowCCSpecDetails = True
        End If
      End If
      ' The heading and the original-language entry are added together, so the heading never
      ' appears without an entry under it.
      If flagShowCCSpecDetails Then
        _prot.AddText("<b>" + CCountry(.cc).Translate("cc specific adaptions:") + "</b>")
        ' OriLng:
        _prot.AddText("<li>" + CCountry(.cc).Translate("Original language") + ": " + GetOriLngName(.cc, .detail))
      End If
    End With
  End Sub

End Class
