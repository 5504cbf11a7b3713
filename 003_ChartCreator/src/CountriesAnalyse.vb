Imports VelneZa
Imports VelneZa.SpecificClasses.Analyse

''' <summary>
''' Fetches the top countries of a result table and draws them as a pie, each slice named after
''' its country in the program's country list.
''' </summary>
Public Class CountriesAnalyse
    Private ReadOnly _chrtCreatr As New ChartCreator
    Private ReadOnly _svrTopCountries As New ServerTopCountries

    Public Sub Start(ByVal svrTabId As Long, ByVal anlType As Analyse.CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst As Integer() = Nothing)
        Dim countries As New List(Of Analyse.AnalyseEntry)

        If Not _svrTopCountries.GetCountries(countries, svrTabId, anlType, isMemberbased, memLst) Then
            Dim msg As New Common.Forms.DialogBox
            msg.ShowError("Server Error in Analyse")
            Return
        End If

        ' The server names each country by its id in the country list.
        For Each cc As INavOptions.SIPConst.CountryCode In INavOptions.ExtendedInterface.Default.ConstXml.CountryCodeList
            For Each ety As Analyse.AnalyseEntry In countries
                If ety.Id = cc.CcId Then ety.Name = cc.Text
            Next
        Next

        _chrtCreatr.CreateCountrysChart(countries, anlType, isMemberbased, svrTabId)
    End Sub
End Class
