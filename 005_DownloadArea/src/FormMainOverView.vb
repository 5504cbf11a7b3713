' Holds the control references and runtime state of FormMainOverView, a partial class derived from
' RentaRia.InavBaseForm and marked as designer-generated. The controls are Friend WithEvents
' fields, so any Handles clauses in the class bind to whatever instance each field currently
' holds. The private fields hold flags, enum settings and thread references. Each one starts at
' its Visual Basic default (False, Nothing or 0) unless it has an initializer here. Public fields
' expose hosted dialog forms and an image viewer to any code that can reach the form.
Imports System.Threading
Imports INavOptions.Options
Imports VelneZa
Imports InavBasics
Imports SearchArea
Imports INavAppControls
Imports SearchArea.Options
Imports RentaRia
Imports WordExport
Imports InExport
Imports SIPServerUpdate
Imports SIPServerTreeWPF
Imports InavOptionsUi
Imports SIPFamilyChart
Imports ActionItems
Imports TextHighlighting
Imports DocumentLinkBrowser
Imports TextFormatting
Imports Common
Imports ChartCreator
Imports ApplicantClass2
Imports System.Windows.Forms.Integration
Imports System.Windows.Controls.DataVisualization.Charting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The four auto-page interval items are separate WithEvents fields, so each can be handled on
    ''' its own or share one handler listed in a Handles clause.
    ''' </summary>
    Friend WithEvents ToolStripMenuItemAutoPageTimerInterval1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAutoPageTimerInterval2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAutoPageTimerInterval3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAutoPageTimerInterval4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonFolderSelectionAndAdministration As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFolderAssignment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonShowDlgHighlighting As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonApplicantGrouping As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonOpenKeyWords As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCleverSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDashBoard As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonExitImager As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mainBigImageList As System.Windows.Forms.ImageList
    Friend WithEvents statBar As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Despite the lbl prefix, this field is typed as Common.Controls.SipToolStripProgressBar, not
    ''' as a ToolStripStatusLabel like the status fields that follow it.
    ''' </summary>
    Friend WithEvents lblStat As Common.Controls.SipToolStripProgressBar
    Friend WithEvents lblTarDb As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblResult As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblLoaded As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblShown As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSelected As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mainSmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents pnlDistanceBar As System.Windows.Forms.Panel
    ''' <summary>
    ''' Each grid column is its own WithEvents field, so code can reach a column directly instead of
    ''' looking it up by name or index.
    ''' </summary>
    Friend WithEvents colRank As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBlank As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDocCmt As Common.Controls.SipImageColumn
    Friend WithEvents colDocNo As Common.Controls.SipDropDownColumn
    Friend WithEvents colLs As Common.Controls.SipImageColumn
    Friend WithEvents colReadStat As Common.Controls.SipImageColumn
    Friend WithEvents colPdf As Common.Controls.SipImageColumn
    Friend WithEvents colDocLnk As Common.Controls.SipImageColumn
    Friend WithEvents colFiled As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPublished As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGranted As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colApp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAppNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFamSgtUsr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFamSgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCitationFrw As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Assigning a new instance to a WithEvents field moves its Handles-bound handlers to the new
    ''' object, so replace controls only through the field.
    ''' </summary>
    Friend WithEvents KopierenToolStripMenuItem As ToolStripMenuItem

#Region "Member Vars"
    ''' <summary>
    ''' This Integer starts at 0 until code assigns it.
    ''' </summary>
    Private actSelectionButton As Integer
    ''' <summary>
    ''' Starts at the default amount (+50).
    ''' </summary>
    Private _actSearchMoreButtonIndex As SearchManager.EnumSearchMoreIndex = SearchManager.EnumSearchMoreIndex.eSearchMoreIndex_Default
    ''' <summary>
    ''' Starts at the default interval (3 s).
    ''' </summary>
    Private _eAutoPageTiming As EnumAvailableAutoPageTimings = EnumAvailableAutoPageTimings.eAvailableTimingDefault
    ''' <summary>
    ''' This flag starts False, so the form begins in the not-playing state.
    ''' </summary>
    Private _bIsPlaying As Boolean

#End Region


#Region " WINDOW STUFF "


    ''' <summary>
    ''' Both init flags start False, so any check on them reads "not done" until code sets them.
    ''' </summary>
    Private initDone As Boolean
    Private guiInitDone As Boolean

    ''' <summary>
    ''' The field is Nothing until a thread is assigned, so code must check it before calling Join,
    ''' IsAlive or similar members, or it throws NullReferenceException.
    ''' </summary>
    Private th_initAsync As Thread

    ''' <summary>
    ''' This flag starts False, so the default is the asking path.
    ''' </summary>
    Private m_bCloseWithoutAsking As Boolean


#End Region ' WINDOW STUFF

#Region "Member Definitions"


    ''' <summary>
    ''' A class-level Dim is Private in Visual Basic, so this field has the same access as its
    ''' Private neighbours.
    ''' </summary>
    Dim mResLstCntxMenu As SipResultListContextMenu
    Private m_result As SearchResult

    Private _bIsFilterEnabled As Boolean
    Private m_bIsResultList_OnePerFam As Boolean 'is result List in single fam mode or nit

#Region "Member Dialogs"
    ' Ansicht & Analyse fenster
    Private m_HistoryFormIsHidden As Boolean
    ''' <summary>
    ''' All the IsHidden flags in this region start False, meaning no dialog counts as hidden until
    ''' code sets its flag.
    ''' </summary>
    Private m_ExcelIsHidden As Boolean
    Private m_FolderAssignIsHidden As Boolean
    Private m_FolderAdministrationIsHidden As Boolean
    ' search & filter
    Private m_SearchDialogIsHidden As Boolean
    Private m_SearchExplorerIsHidden As Boolean
    Private m_CleverSearchIsHidden As Boolean

    Private m_ResultsetIsHidden As Boolean

    ' Main form ansicht & analyse fenster
    Private m_DetailAnsichtIsHidden As Boolean
    Private m_ApplicantIsHidden As Boolean
    Private m_ApplicantRelationIsHidden As Boolean
    Private m_WordCountIsHidden As Boolean
    Private m_TpcIsHidden As Boolean
    Private m_IpcIsHidden As Boolean
    Private m_AppUserIsHidden As Boolean
    Private m_AppAutoIsHidden As Boolean
    Private m_GrafAnlIsHidden As Boolean
    Private m_FamilyDiagrammIsHidden As Boolean

    'Export Dlgs
    Private m_CommentHistoryIsHidden As Boolean
    Private m_CitationTreeIsHidden As Boolean
    Private m_ExcelExportIsHidden As Boolean
    Private m_WordExportIsHidden As Boolean

#End Region


    ''' <summary>
    ''' Like th_initAsync, this stays Nothing until code assigns a thread.
    ''' </summary>
    Private th_startkeydetection As Thread
    Private _bIsKeyDetectBusy As Boolean 'thread locker primitive


#End Region



#Region "Member Properties"
    ''' <summary>
    ''' This flag starts False until code sets it.
    ''' </summary>
    Private m_bShowStartPage As Boolean

#End Region

#Region "Member classes"

#Region "hosting"

    ''' <summary>
    ''' These hosted-form fields are Public and start as Nothing, so callers must check for Nothing
    ''' before use, and any code with access can replace the instance.
    ''' </summary>
    Public FolderAssignForm As FormSegmentAssign

    Public FolderAdministrationForm As FormSegmentSelection

    Public IpcForm As FormTopIpc
    ''' <summary>
    ''' CpcForm has the same type as IpcForm, FormTopIpc, so the form can hold two independent
    ''' instances of that dialog.
    ''' </summary>
    Public CpcForm As FormTopIpc
    Public FormTopAppUserClass As FormTopAppUserClass
    Public FormTopAppAutoClass As FormTopAppAutoClass

    Public ApplicantForm As AssignApplicantToGroupDialog
    Public ApplicantRelation As ApplicantClass2.SelectSipStdDialog
#End Region

#Region "Image Viewer"
    ''' <summary>
    ''' This Public field is Nothing until code assigns an ImageViewer, so callers must guard
    ''' against Nothing.
    ''' </summary>
    Public imViewer As ImageViewer

#End Region

#End Region


End Class
