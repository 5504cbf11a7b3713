' Designer-managed half of the patent view form, declaring its child controls, the public events
' it raises and private fields for the current task item, document status, workflow history
' window, translation form and document number. Controls declared WithEvents can be wired through
' Handles clauses in the other half of the class. Dispose releases the designer's components
' container and then always hands over to the base form.
Imports ActionItems.ViewModels
Imports ActionItems.Windows
Imports Common.Controls
Imports SIPCitationTree
Imports SIPFamilyChart
Imports VelneZa
Imports VelneZa.Tasks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPatentView
    Inherits RentaRia.InavBaseForm

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ElementHost is the Windows Forms control that embeds WPF content inside this form.
    ''' </summary>
    Friend WithEvents HostLoadingCircle As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents PanelEvaluation As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStripLabelFiled As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextFiled As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents pnlDistanceBar As System.Windows.Forms.Panel
    Friend WithEvents pnlLwrDistanceBar As System.Windows.Forms.Panel
    Friend WithEvents LabelDocNo As RentaRia.LabelExt
    Friend WithEvents btnReadNotRel As RentaRia.ToolStripButtonExt
    Friend WithEvents lblDocCmtStat As RentaRia.LabelExt
    Friend WithEvents lblAddFldTab As System.Windows.Forms.Label
    Friend WithEvents lblTranslateTo As System.Windows.Forms.Label
    Friend WithEvents cboDocCmtStat As RentaRia.ImageComboBoxExt
    Friend WithEvents CommentArea As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tabAddFld As AddFldTable
    Friend WithEvents btnTaskInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTaskCmtInfo As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to its events; handlers would
    ''' need AddHandler.
    ''' </summary>
    Friend LoadingCircleTrans As WPFCommon.LoadingCircle
    Friend WithEvents picImage As MultipageImage
    Friend WithEvents picMosaic As MosaicView
    Friend WithEvents txtBoxComment As GreyedTextBox
    Friend WithEvents txtDocCmt As GreyedTextBox
    Friend WithEvents txtPatentInfo As SipFlatTextBox
    Friend WithEvents prgImg As SipProgressBar

    ''' <summary>
    ''' RaiseEvent on any of these events does nothing while no listener is attached, so callers
    ''' never need to test for subscribers.
    ''' </summary>
    Public Event ImageRotationChanged As ImageRotationChangedEventHandler
    Public Event ImagePositionChanged As ImagePositionChangedEventHandler
    Public Event TaskItemStatChanged As TaskItemStatChangedEventHandler
    Public Event AddFldChanged As AddFldChangedEventHandler
    Public Event DocCommentStatusChanged As DocCommentStatusChangedEventHandler
    Public Event ButtonClick As ButtonClickEventHandler
    Public Event SearchButtonClick As SearchButtonClickEventHandler
    Public Event PatentChange As PatentChangeEventHandler
    Public Event StartCleverSearch As StartCleverSearchEventHandler
    Public Event PDFDownloadReadyOrFailed As PDFDownloadReadyOrFailedEventHandler



    Private meFullTextHandler As FullTextHandler

    Private m_TaskItem As Items.Model
    Private meLastUsrTaskItem As Items.Model

    Private m_AssignedDocStatus As VelneZa.Evaluation.Status.Model
    Private m_workFlowHistory As WorkFlowHistoryWindowViewModel
    Private m_workFlowWindow As WorkflowHistoryWindow
    Private meFormTranslation As FormTranslation
    Private _Min_SplitMainWidth As Integer

    Private m_DocNo As DocNoValue

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this designer method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally runs the base Dispose even when disposing the components throws.
        Try
            ' components stays Nothing when the designer added no components, and disposing is
            ' False on the finalizer path, where managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
