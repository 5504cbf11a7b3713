' Declares the designer-managed half of a search dialog form. It holds the toolbar buttons, layout
' panels and two search container controls. A tab control's pages carry a patent-number box,
' document-number and country-code text boxes, and two checkboxes. The file also defines the
' events and state fields the class relies on. Dispose releases the designer's component container
' before the base form tears itself down, and shared fields keep their values across every
' instance of the dialog.
Imports SearchArea.Controls
Imports SearchArea.Classes.Search
Imports SearchArea.PatentNo.Classes
Imports SearchArea.PatentNo.Classes.Search
Imports SearchArea.PatentNo.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SearchAreaDialog
	Inherits Common.Forms.SipSimpleForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that methods can bind to each control's events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents btnClear As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnSaveAs As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
    Friend WithEvents btnTools As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
    Friend WithEvents btnSave As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents btnOpenSearch As LngSelect.LocalisedControls.SipToolStripDropDownButtonControl
    Friend WithEvents pnlHead As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents btnChkStd As LngSelect.LocalisedControls.SipToolStripButtonControl
    ''' <summary>
    ''' Same MainSearchContainer type as pnlMainSearchContainer below, giving the dialog two
    ''' independent container instances.
    ''' </summary>
    Friend WithEvents pnlMainSearchContainerSimpleSearch As MainSearchContainer
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnSpace2 As LngSelect.LocalisedControls.SipToolStripButtonControl
    Friend WithEvents pnlHeaderBorder As System.Windows.Forms.Panel
    Friend WithEvents btnResultSetList As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents btnSearchTree As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents pnlMainSearchContainer As MainSearchContainer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents tabPatNoSearch As LngSelect.LocalisedControls.TabPage
    Friend WithEvents btnSimple2Adv As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As LngSelect.LocalisedControls.TabPage
    ''' <summary>
    ''' A CleanRichTextBox from this project's namespace, whereas txtDocNo and txtCC are plain
    ''' TextBox controls.
    ''' </summary>
    Friend WithEvents txtPatNo As SearchArea.CleanRichTextBox
    Friend WithEvents SipSimpleButton1 As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents TabPage2 As LngSelect.LocalisedControls.TabPage
    Friend WithEvents lblSearchOptions As LngSelect.LocalisedControls.Label
    Friend WithEvents txtDocNo As System.Windows.Forms.TextBox
    Friend WithEvents txtCC As System.Windows.Forms.TextBox
    Friend WithEvents lblDoc As LngSelect.LocalisedControls.Label
    Friend WithEvents lblCC As LngSelect.LocalisedControls.Label
    Friend WithEvents cBxPatNo As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cBxAppNo As LngSelect.LocalisedControls.CheckBox

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base form's Dispose still runs if disposing the component
        ' container throws.
        Try
            ' Components are released only on explicit disposal; the container stays Nothing when
            ' the designer added no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Fields and Properties "

#Region " Fields and Properties - Public Space " 
    ' Search object
    Public SearchObject As IxsaLix.Types.Search.Object

    'property of the searcharea showing if Ok had been clicked (then values shall be evaluated) or Cancel

    Public FullTextTerms As String

    ''' <summary>
    ''' Shared, so a single reference belongs to the type and is seen by every dialog instance.
    ''' </summary>
    Private Shared m_default As SearchAreaDialog

#End Region

#Region " Fields and Properties - Private Space " 

    ''' <summary>
    ''' Each dialog instance keeps its own subscriber list for this event.
    ''' </summary>
    Public Event SearchAdvanced As SearchAdvancedEventHandler

    Private tMnuBg As Common.Controls.SipControlBackGround

    ''' <summary>
    ''' Three separate manager references; none is initialised here, so each is Nothing until
    ''' assigned.
    ''' </summary>
    Private searchMngrAdv As MainSearchManager
    Private searchMngrSimple As MainSearchManager
    Private _SearchManager As MainSearchManager

    ''' <summary>
    ''' Per-instance value, unlike the shared activeTab below, which outlives individual dialogs.
    ''' </summary>
    Private startUpTab As Integer
    ''' <summary>
    ''' shared property of the active tab - to remember it to the next 
    ''' searcharea show
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared activeTab As Integer
    ' Variable to remember the last active tab
    Private lastActiveTab As LngSelect.LocalisedControls.TabPage

    ' Checkboxes init variable
    Private cBxInit As Boolean

    ' Patent Number Search
    Public Event SearchPatNo As SearchPatNoEventHandler

    ''' <summary>
    ''' Starts as False, as all Boolean fields do in VB, until code sets it.
    ''' </summary>
    Private initDone As Boolean

    Public Event ShowWordList As ShowWordListEventHandler
    ''' <summary>
    ''' A Shared event attaches handlers to the type, so one subscription receives raises from any
    ''' instance and stays attached after dialogs close unless it is removed.
    ''' </summary>
    Public Shared Event ShowSearchHistory As ShowSearchHistoryEventHandler
    Public Event ShowResultSetList As ShowResultSetListEventHandler
    Public Event ShowSearchTree As ShowSearchTreeEventHandler

#End Region

#End Region

End Class
