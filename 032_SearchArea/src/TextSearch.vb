''' <summary>
''' Eine Text suche.
''' </summary>
Public Class TextSearch
    Inherits SearchBase


    ''' <summary>
    '''     Gibt an , wie die Textabschnitte heissen.
    ''' </summary>
    <Flags()>
    Public Enum TextSearchType
        ''' <summary>
        '''    Die Texte stehen in Titel der Erfindung.
        ''' </summary>
        title = 1

        ''' <summary>
        '''    Die Texte stehen in Zusammenfassung.
        ''' </summary>
        abst = 2

        ''' <summary>
        '''    Die Texte stehen in Ansprüche.
        ''' </summary>
        claim = 4

        ''' <summary>
        '''     Die Texte stehen in Beschreibung.
        ''' </summary>
        description = 8

        ''' <summary>
        ''' Die textabschnitt werden als getrennte dokument angesehen.
        ''' </summary>
        sperated = 16

        ''' <summary>
        ''' Nach dem ersten fundstellen wird nach der kompletten familie gesucht
        ''' </summary>
        family = 32
    End Enum

    ''' <summary>
    ''' gibt an in welchem sprachraum gesucht wurde
    ''' </summary>
    Public Enum TransOptions
        ''' <summary>
        '''   nur übersetzungen
        ''' </summary>
        translation = 1

        ''' <summary>
        ''' nur orginal datensatz
        ''' </summary>
        onlyText = 2

        ''' <summary>
        ''' beide sprachräume
        ''' </summary>
        both = 3
    End Enum

    ''' <summary>
    ''' Gibt an welche Textabschnitt durchsucht werden sollen.
    ''' </summary>
    Public Type As TextSearchType
    ''' <summary>
    ''' in welchem sprachraum gesucht werden soll
    ''' </summary>
    Public TranslationOptions As TransOptions = TransOptions.onlyText

    ''' <summary>
    ''' Gibt den text welcher gesucht werddesn soll.
    ''' </summary>
    Public Text As String


    ''' <summary>
    ''' Schreibt die inavXML.
    ''' </summary>
    ''' <remarks>Basisfunktion. </remarks>
    Public Overrides Sub GetInavXML(searchXml As InavXMLCreator)
        ' Each set flag adds one letter in the fixed order T, A, C, D, S, F; for example title
        ' Or claim Or family gives "TCF", and no flag gives an empty string.
        Dim sConfig As String = ""
        If (Type And TextSearchType.title) = TextSearchType.title Then sConfig &= "T"
        If (Type And TextSearchType.abst) = TextSearchType.abst Then sConfig &= "A"
        If (Type And TextSearchType.claim) = TextSearchType.claim Then sConfig &= "C"
        If (Type And TextSearchType.description) = TextSearchType.description Then sConfig &= "D"
        If (Type And TextSearchType.sperated) = TextSearchType.sperated Then sConfig &= "S"
        If (Type And TextSearchType.family) = TextSearchType.family Then sConfig &= "F"

        ' onlyText, and any value not listed below, maps to "W"; both maps to "I" and
        ' translation to "O".
        Dim transloc As String = "W"

        If TranslationOptions = TransOptions.both Then transloc = "I"
        If TranslationOptions = TransOptions.translation Then transloc = "O"


        searchXml.AddBrk("ftfp")

        searchXml.AddCol("text")
        searchXml.AddColAttribute("d1", Me.Text) 'Data1
        searchXml.AddColAttribute("d2", sConfig) 'Data2
        searchXml.AddColAttribute("d3", transloc) 'Data3
        ' wholefam comes from FullFamily of the base class and does not depend on the family
        ' flag, which is sent separately as "F" in d2.
        searchXml.AddColAttribute("wholefam", Me.FullFamily) 'scope
    End Sub

    ''' <summary>
    ''' Gibt den Typ der Suche an.
    ''' </summary>
    ''' <value>Fester Wert</value>
    ''' <returns>Name der Suche."Textsearch"</returns>
    Public Overrides ReadOnly Property SearchName() As String
        Get
            ' SearchProcessor puts this name into its execution error messages.
            Return "TextSearch"
        End Get
    End Property
End Class
