' A search block that turns a previously saved server result set into a search condition.
' OpenGlobal reads the set id, display name and whole-family flag from condition XML and hands
' them to OpenFromId, which stores them and fills a read-only text box. MakeGlobXML and the shared
' CreateXml overloads write the same three attributes back. GetSearch turns the stored id and flag
' into a ResultSearch.
Imports SearchArea.Common
Public Class SBTMPResultSet
    Inherits BaseSearchBlock
    Private ctrlResultName As TextBox
    ''' <summary>
    ''' Zero means no result set has been opened, and CheckIsEmpty treats it that way.
    ''' </summary>
    Private svrTabId As Long = 0
    Private resultName As String = ""
    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LngSelect.LocalisationDb.GetLng(1774)
        meTitleCollapsed = meTitleExpand
        Me.Title = meTitleExpand
    End Sub
    Protected Overrides Sub SetSize(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The big height is always 60, whatever the caller passes.
        MyBase.SetSize(inSmallHeight, 60)
    End Sub
    Protected Overrides Sub CreateControls()
        ctrlResultName = Me.MakeCtrl(New TextBox, "ctrlResultName", New Size(95, 20), New Point(30, 5), 0)
        ctrlResultName.ReadOnly = True
    End Sub
    Protected Overrides Sub AddControls()
        AddControl(ctrlResultName)
    End Sub
    ''' <summary>
    ''' The name is taken from the argument first, then from the search history's tab name, then
    ''' from the id itself, so id 42 with no name and no history shows "42". When history exists,
    ''' its session name and " - " are put in front.
    ''' </summary>
    Public Sub OpenFromId(ByVal iSvrTabId As Long, ByVal inResultName As String)
        Dim xTabName As String = ""
        svrTabId = iSvrTabId
        resultName = inResultName
        If Glob.SearchHistory IsNot Nothing Then
            xTabName = Glob.SearchHistory.GetSessionFromSvrTab(svrTabId) + " - "
            If (resultName.Trim.Length = 0) Then
                resultName = Glob.SearchHistory.GetTabNameFromSvrTab(svrTabId)
            End If
        End If
        If resultName.Trim.Length = 0 Then
            resultName = svrTabId.ToString
        End If
        ctrlResultName.Text = xTabName + resultName
    End Sub
    Protected Overrides Sub OnLayoutPerformed()
        MyBase.OnLayoutPerformed()
        If ctrlResultName IsNot Nothing Then
            ' The box starts at x 30, so subtracting 38 leaves an 8 pixel margin on the right.
            ctrlResultName.Width = Me.Width - 38
        End If
    End Sub
    Protected Overrides Sub OpenGlobal(ByVal xDoc As System.Xml.XmlDocument, ByVal isSearchTest As Boolean)
        Dim xAttrib As System.Xml.XmlNode
        Dim resultName As String = ""
        ' The condition is expected as the first child of the root's first child. A missing
        ' wholefam attribute leaves the flag unchanged, and any value other than "1" clears it.
        xAttrib = xDoc.FirstChild.FirstChild
        If xAttrib.Attributes.GetNamedItem("wholefam") IsNot Nothing Then
            If xAttrib.Attributes.GetNamedItem("wholefam").Value.Equals("1") Then
                Me.IncludeWholeFam = True
            Else
                Me.IncludeWholeFam = False
            End If
        End If
        If xAttrib.Attributes("rstnme") IsNot Nothing Then
            resultName = xAttrib.Attributes("rstnme").Value
        End If

        ' The rstset attribute must be present and numeric, because its text is converted to the
        ' Long id.
        OpenFromId(xAttrib.Attributes("rstset").Value, resultName)
    End Sub

    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        CreateXml(prs, svrTabId, resultName, Me.IncludeWholeFamNum)
    End Sub
    Public Overrides Function GetSearch() As SearchBase
        Dim xSearch As New ResultSearch
        xSearch.ServerTabId = Me.svrTabId
        xSearch.FullFamily = Me.IncludeWholeFam
        Return xSearch
    End Function
    Public Overloads Shared Function CreateXml(ByVal rstId As Long, ByVal rstName As String, ByVal withFam As Long) As String
        Dim rXml As String
        Dim prs As New DownLoadCommon.Parse
        prs.CreateXmlEty("Cnd")
        CreateXml(prs, rstId, rstName, withFam)
        rXml = prs.GetSource
        Return rXml
    End Function
    Public Overloads Shared Sub CreateXml(ByVal prs As DownLoadCommon.Parse, ByVal rstId As Long, ByVal rstName As String, ByVal withFam As Long)
        ' The attribute names written here are the same ones OpenGlobal reads.
        prs.xmlSrch.AddBrk(0, "resSetComp")
        prs.xmlSrch.AddCol("resultcomp", 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.AddMoreAttribute("rstset", rstId)
        prs.xmlSrch.AddMoreAttribute("rstnme", rstName)
        prs.xmlSrch.AddMoreAttribute("wholefam", withFam.ToString)
        prs.xmlSrch.CloseCol()
        prs.xmlSrch.CloseBrk()
    End Sub

    ''' <summary>
    ''' Same output as CreateXml with withFam 0, so whole family is off.
    ''' </summary>
    Public Shared Function CreateResultXml(ByVal rstId As Long, ByVal rstName As String) As String
        Dim rXml As String
        Dim prs As New DownLoadCommon.Parse
        prs.CreateXmlEty("Cnd")
        CreateXml(prs, rstId, rstName, 0)
        rXml = prs.GetSource
        Return rXml
    End Function
    Protected Overrides Sub CheckIsValid()
        Return
    End Sub
    ''' <summary>
    ''' An id alone is not enough, because a blank stored name also counts as empty.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        If svrTabId = 0 Then
            Return True
        End If
        If String.IsNullOrWhiteSpace(Me.resultName) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Do nothing here
    ''' </summary>
    Public Overrides Sub ClearBlock()
        Return
    End Sub
End Class
