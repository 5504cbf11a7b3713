Imports INavOptions.SearchHitListOptions
Imports INavOptions.PresentationOptions
Imports INavOptions
Imports SIP.Core
Imports System.Windows
Imports System.Timers

Partial Public Class FormMainOverView
    Inherits RentaRia.InavBaseForm

    ''' <summary>Instance of a result list for searches</summary>
    Public WithEvents ctrlDwnldLst As SipResultList

#Region "Private Members"
    ''' <summary>Timer for playing a show with automaticly changing documents</summary>
    Private WithEvents playTimer As System.Timers.Timer

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind to events on the chart interface. Assigning
    ''' another instance moves those handlers to it, and Nothing detaches them.
    ''' </summary>
    Private WithEvents _analyse As ChartCreator.ChartCreator_Itf
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Public and WithEvents, so code outside the form may replace the start page. Handles-bound
    ''' handlers follow each new instance, and assigning Nothing detaches them.
    ''' </summary>
    Public WithEvents m_StartPage As DownloadAreaStartPage
#End Region

End Class
