' Declares the state of a patent view form built on SipSimpleForm: image and mosaic controls, a
' set of public events for other code to subscribe to, and private fields for family members,
' document and member IDs, sort order, full text, citation tree and comment status. The
' constructor builds the designer layout, and Dispose releases the designer's component container
' before handing off to the base class.
Imports VelneZa
Imports IxsaLix.Classes
Imports IxsaLix.SIP
Imports IxsaLix.SIP.ServerCommunicator
Imports IxsaLix.SIP.Enums
Imports IxsaLix.Forms
Imports IxsaLix.Extensions
Imports IxsaLix.Lng
Imports IxsaLix.Controls
Imports IxsaLix.Classes.Helper
Imports IxsaLix.Logging
Imports IxsaLix.Threading
Imports IxsaLix.Services
Imports VelneZa.Query
Imports LngSelect.LocalisedControls
Imports SIPCitationTree
Imports VelneZa.Structures
Imports SIPFamilyChart
Imports CommentHistory
Imports WPFCommon

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPatentView
    Inherits SipSimpleForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend LoadingCircleTrans As WPFCommon.LoadingCircle
    Friend WithEvents picImage As IxsaLix.Controls.MultipageImage
    Friend WithEvents picMosaic As IxsaLix.Controls.MosaicView

#Region "Events"
    Public Event ImageRotationChanged As ImageRotationChangedEventHandler
    Public Event ImagePositionChanged As ImagePositionChangedEventHandler
    Private _zoomFactor As Single
    Public Event DocCmtChanged As DocCmtChangedEventHandler
    Public Event ButtonClick As ButtonClickEventHandler
    Public Event SearchButtonClick As SearchButtonClickEventHandler
    Public Event PatentChange As PatentChangeEventHandler
    Public Event StartCleverSearch As StartCleverSearchEventHandler
    Public Event MemStatChanged As MemStatChangedEventHandler
#End Region

#Region "Attributes"
    Private ReadOnly _toolTipLs As New ToolTip()

    Private meUpldOptLockObj As New Object
    ''' <summary>
    ''' Family members keyed by a Long ID; the dictionary starts empty rather than Nothing, so
    ''' lookups need no null check.
    ''' </summary>
    Private meFamily As New Dictionary(Of Long, SipPatentMember)
    Private meDocId As Long = 0
    Private meMemId As Long = 0
    Private meScrollPos As Long = 0
    ''' <summary>
    ''' Stores the sort order of each column
    ''' </summary>
    ''' <remarks>Column Index is the dictionary key, sort order the dictionary value</remarks>
    Private mSortOrder As New Dictionary(Of Integer, SortOrder)
    ''' <summary>
    ''' Starts as Nothing, so it must be assigned before any member is called on it.
    ''' </summary>
    Private meFullTextHandler As FullTextHandler = Nothing
    Private meFullText As New FullTextInfo
    ''' <summary>
    ''' Created with the form, so any Handles clauses for its events are wired from construction on.
    ''' </summary>
    Private WithEvents citTree As New SIPCitationTree.Itf
    ''' <summary>
    ''' Declared WithEvents but starting as Nothing, so its handlers only fire once an instance is
    ''' assigned.
    ''' </summary>
    Private WithEvents mDocNoMenu As IxsaLix.Controls.SipContextMenu = Nothing
    Private WithEvents btnShowAllImgBtn As IxsaLix.Controls.SipToolStripButtonControl = Nothing

#End Region

#Region "Inits "
    ' Zur Verzögerung oder Bündelung doppelter Aufrufe
    Private meClickHandler As New MultipleCallHandler

    ''' <summary>
    ''' Status and change flags all start False.
    ''' </summary>
    Private meDocCmtStatLoaded As Boolean = False
    Private meStatList As VelneZa.DocCmtStatusList
    Private meDocCmtChanged As Boolean = False
    Private meAddFldChanged As Boolean = False
    ''' <summary>
    ''' Sorting starts on the Doc column.
    ''' </summary>
    Private meLastSortCol As Column = Column.Doc

#End Region

    Private _noSplitSave As Boolean = True

#Region "Translation"
    Dim meFormTranslation As FormTranslation = Nothing
    Private ReadOnly _languages As New Dictionary(Of Long, String)
#End Region

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose call, not from a finalizer,
            ' and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
