Imports DownloadArea.DownLoadCommon
Imports Common.Types.TypeResult
Imports System.Windows.Controls.DataVisualization.Charting
Imports DownloadArea.IpcClassLib
Imports VelneZa.User
Imports RentaRia.Migration
Imports System.ServiceModel
Imports InavOptions
Imports DocumentLinkBrowser.NiceTreeHandling
Imports DocumentLinkBrowser.DocumentLinkBrowseResources
Imports VelneZa.Transaction
Imports VelneZa.WCFService

Partial Public Class AdminDashboardControl
  Inherits System.Windows.Controls.UserControl

End Class
