''' <summary>
''' Documents that name a value of a physical unit in a range (SBpatentunit); the range is given in
''' the unit's base unit.
''' </summary>
Public Class PatentUnitSearch
    Inherits SearchBase

    Public UnitName As String
    Public MinValue As Decimal
    Public MaxValue As Decimal

    ''' <summary>
    ''' The same attributes as SBpatentunit writes into a saved search: d1 unit, d2 minimum, d3
    ''' maximum.
    ''' </summary>
    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        searchXml.AddBrk("patentunit")
        searchXml.AddCol("patentunit", 0, 8)
        searchXml.AddColAttribute("d1", UnitName)
        searchXml.AddColAttribute("d2", SBpatentunit.DecimalToStr(MinValue))
        searchXml.AddColAttribute("d3", SBpatentunit.DecimalToStr(MaxValue))
        searchXml.AddColAttribute("wholefam", FullFamily)
    End Sub

    Public Overrides ReadOnly Property SearchName As String
        Get
            Return "PatentUnitSearch"
        End Get
    End Property
End Class
