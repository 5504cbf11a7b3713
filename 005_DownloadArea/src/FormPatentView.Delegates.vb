' Declares the delegate types that fix the argument lists for FormPatentView's handlers: image
' rotation and position changes, document comment status, patent changes, button and search
' clicks, PDF download completion, clever search and task item changes.
Option Explicit On
Option Strict On
Imports System.Windows.Threading
Imports InavOptionsUi.Options.Options
Imports VelneZa.Evaluation
Imports System.Drawing.Printing
Imports Common
Imports DocumentLinkBrowser
Imports RentaRia
Imports InavDocView
Imports InavOptionsUi
Imports KeyWords
Imports ScintillaNET
Imports SearchArea.CleverSearchImpl
Imports SIP.Core
Imports VelneZa
Imports SyntaxHighlighting
Imports System.Drawing.Drawing2D
Imports InavBasics.PatentFtsSearcher
Imports SearchArea.SearchEngineComponentSimilarity
Imports SearchArea.TextSearchForm
Imports System.Collections.Generic
Imports WPFCommon
Imports System.Windows.Forms
Imports System.Drawing
Imports InExport
Imports InavBasics
Imports WordExportNS
Imports ApplicantNm
Imports INavOptions
Imports TextHighlighting
Imports TextFormatting
Imports InavBasics.PatentComponentSearcher
Imports InavBasics.MilitaryConst
Imports VelneZa.ServerStubs
Imports VelneZa.CommFunctions
Imports VelneZa.DefaultServiceAddr
Imports UserObject
Imports VelneZa.Evaluation.Status

Partial Public Class FormPatentView
    Inherits InavBaseForm

    ''' <summary>
    ''' The handler gets the sending control, the image position and the new RotateFlipType value.
    ''' </summary>
    Public delegate Sub ImageRotationChangedEventHandler(ByVal sender As Control, ByVal imgPos As Integer, _
           ByVal rotation As RotateFlipType)
    Public delegate Sub ImagePositionChangedEventHandler(ByVal sender As Control, ByVal imgPos As Integer)

    ''' <summary>
    ''' Passes every identifier along with both status models, and isDelete tells handlers whether
    ''' the comment was removed rather than changed.
    ''' </summary>
    Public Delegate Sub DocCommentStatusChangedEventHandler(ByVal famId As Integer, ByVal memId As Integer, _
           ByVal docId As Integer, ByVal cmtId As Integer, ByVal s As VelneZa.Evaluation.Status.Model, ByVal sHighest As VelneZa.Evaluation.Status.Model, ByVal isDelete As Boolean)
    Public Delegate Sub PatentChangeEventHandler(ByVal p As SipPatentMember)
    Public Delegate Sub ButtonClickEventHandler(ByVal t As ButtonClickType, ByVal actPat As SipPatentMember)
    ''' <summary>
    ''' Carries the click type plus an integer-keyed string dictionary rather than a single patent.
    ''' </summary>
    Public Delegate Sub SearchButtonClickEventHandler(ByVal t As ButtonClickType, ByVal lst As Dictionary(Of Integer, String))
    ''' <summary>
    ''' Has no parameters, so one handler covers both outcomes and cannot tell success from failure
    ''' by its arguments.
    ''' </summary>
    Public Delegate Sub PDFDownloadReadyOrFailedEventHandler()
    Public Delegate Sub StartCleverSearchEventHandler(ByVal docId As Integer, ByVal memId As Integer)

    ''' <summary>
    ''' Has no arguments, so handlers must read any changed task state themselves.
    ''' </summary>
    Public Delegate Sub TaskItemStatChangedEventHandler()

    ''' <summary>
    ''' Argument-less delegate for the Invoke calls that clear the view's controls.
    ''' </summary>
    Private Delegate Sub clrList()

End Class
