' Search block of five legal-status checkboxes that turns the ticked options into numeric status
' codes and restores them from saved XML. Not specified stands for codes 0 and 1; Public, Granted,
' Dead and Utility model add 2, 4, 8 and 16. GetSearch puts the codes into a
' LegalStatusSimpleSearch, and MakeCondXML writes them as a comma list into Parse's xmlSrch.
' OpenSearch reads that list back to tick the boxes. CheckIsValid refuses a block with nothing
' ticked.
Option Explicit On
Option Strict On

Imports System.Xml
Imports SearchArea.DownLoadCommon
Imports LngSelect
Imports BaseDataClass.StpLst_BasicOperation
Imports Drabero.Integration.Framework
Imports Drabero.Integration.Framework.BusinessObjects

Public Class SBLegalStatusEval_Unused
    Inherits BaseSearchBlock

    Private chkNotSpecified As CheckBox
    Private chkPublic As CheckBox
    Private chkGranted As CheckBox
    Private chkDead As CheckBox
    Private chkUtilityModel As CheckBox

#Region " Common things "

    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LocalisationDb.GetLng(163)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

    End Sub

    Protected Overrides Sub SetSmallAndBigHeight(ByVal inSmallHeight As Integer, ByVal inBigHeight As Integer)
        ' The supplied big height is ignored; 130 leaves room below the last checkbox row, placed
        ' at y=83 with height 20.
        MyBase.SetSmallAndBigHeight(inSmallHeight, 130)
    End Sub

    Protected Overrides Sub CreateControls()

        chkNotSpecified = MakeCtrl(New CheckBox, "ctrlNotSpecified", _
          New Size(400, 20), New Point(12, 3), 204)
        chkPublic = MakeCtrl(New CheckBox, "chkPublic", _
             New Size(400, 20), New Point(12, 23), 205)
        chkGranted = MakeCtrl(New CheckBox, "chkGranted", _
             New Size(400, 20), New Point(12, 43), 206)
        chkDead = MakeCtrl(New CheckBox, "chkDead", _
             New Size(400, 20), New Point(12, 63), 207)
        chkUtilityModel = MakeCtrl(New CheckBox, "chkUtilityModel", _
             New Size(400, 20), New Point(12, 83), 208)

    End Sub

    Protected Overrides Sub AddControls()
        AddControl(chkNotSpecified)
        AddControl(chkPublic)
        AddControl(chkGranted)
        AddControl(chkDead)
        AddControl(chkUtilityModel)
    End Sub

    Protected Overrides Sub MakeGlobXML(ByVal prs As Parse, ByVal pos As Integer, ByVal makeShort As Boolean)
        MakeCondXML(prs, pos)
    End Sub

    Protected Overrides Sub OpenGlobal(ByVal xDoc As XmlDocument, ByVal isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

#End Region

#Region " Search - code "

    ''' <summary>
    ''' Wraps the condition in a bracket tagged lsEval, holding column "rs" with one xsIn value: the
    ''' comma list from GetValStr, e.g. "2,8".
    ''' </summary>
    Private Sub MakeCondXML(ByVal prs As Parse, ByVal pos As Integer)
        prs.xmlSrch.AddBrk(pos, "lsEval")
        prs.xmlSrch.AddCol("rs", 0, xmlSearch.compareType.xsDefault)
        prs.xmlSrch.AddVal(GetValStr(), 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.CloseBrk()
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        Dim searchInput As New LegalStatusSimpleSearch
        ' One box stands for two codes, matching GetValStr and SetOptions.
        If chkNotSpecified.Checked Then
            searchInput.List.Add(0)
            searchInput.List.Add(1)
        End If
        If chkPublic.Checked Then searchInput.List.Add(2)
        If chkGranted.Checked Then searchInput.List.Add(4)
        If chkDead.Checked Then searchInput.List.Add(8)
        If chkUtilityModel.Checked Then searchInput.List.Add(16)
        ' The whole-family choice comes from the base block, not from this block's checkboxes.
        searchInput.FullFamily = IncludeWholeFam

        Return searchInput
    End Function

#End Region

#Region " Open Search "

    Private Sub OpenSearch(ByVal xDoc As XmlDocument)
        ' Reads the val attribute three levels below the document's first child and splits it on
        ' commas; a missing node or attribute raises an exception here.
        Dim valList As String() = xDoc.FirstChild.FirstChild.FirstChild.Attributes.GetNamedItem("val").Value.Split(CChar(","))
        SetOptions(valList)
    End Sub

    Private Sub SetOptions(ByVal optList As String())
        For Each allVal As String In optList
            ' Entries are trimmed, so "2, 8" works; either 0 or 1 ticks Not specified, and unknown
            ' codes are ignored. Boxes are only ticked here, never cleared.
            Select Case allVal.Trim
                Case "0", "1"
                    chkNotSpecified.Checked = True
                Case "2"
                    chkPublic.Checked = True
                Case "4"
                    chkGranted.Checked = True
                Case "8"
                    chkDead.Checked = True
                Case "16"
                    chkUtilityModel.Checked = True
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adds a leading comma per code, then drops the first character. Public and Dead ticked gives
    ''' ",2,8", then "2,8"; nothing ticked leaves an empty string.
    ''' </summary>
    Private Function GetValStr() As String
        Dim retVal As String = ""
        If chkNotSpecified.Checked Then retVal += ",0,1"
        If chkPublic.Checked Then retVal += ",2"
        If chkGranted.Checked Then retVal += ",4"
        If chkDead.Checked Then retVal += ",8"
        If chkUtilityModel.Checked Then retVal += ",16"
        If retVal.Length > 0 Then retVal = retVal.Substring(1)
        Return retVal
    End Function

    Protected Overrides Sub CheckIsValid()
        ' An empty list means no box is ticked.
        If GetValStr().Length = 0 Then
            Throw New Exception(LocalisationDb.GetLng(2347))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Always reports the block as not empty, whatever is ticked.
    ''' </summary>
    Public Overrides Function CheckIsEmpty() As Boolean
        Return False
    End Function

    Public Overrides Sub ClearBlock()
    End Sub

End Class
