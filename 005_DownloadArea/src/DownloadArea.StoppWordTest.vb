''' <summary>
''' Decides whether one word is a stop word by looking it up in a fixed table of common German and
''' English function words. The German words use ae/oe/ue/ss spellings instead of umlauts and ß, so
''' "fuer" matches but "für" does not. Parse calls IsStpWrd to reject single search terms that occur
''' too often to be useful. The class holds no state: the table is built anew inside each call and
''' thrown away afterwards.
''' </summary>
Public Class StoppWordList
  ''' <summary>
  ''' The private constructor stops instances from being created, so the class is used only through
  ''' its Shared function.
  ''' </summary>
  Private Sub New()
  End Sub
  ''' <summary>
  ''' Returns True only when the exact string is a key in the table. The lookup uses the default
  ''' string comparer and is therefore case-sensitive, so callers must pass lowercase text, e.g.
  ''' "Und" returns False while "und" returns True.
  ''' </summary>
  Public Shared Function IsStpWrd(wrd As String) As Boolean
    ' Only the keys matter; every value is True and is never read. Because the table is rebuilt on
    ' each call, a query with many words rebuilds it once per word. "and", "or" and "not" are
    ' listed too, but Parse handles them as operators before this check is reached.
    Dim stpWrds As New Dictionary(Of String, Boolean) From {
      {"ab", True}, {"aber", True}, {"allein", True}, {"als", True}, {"also", True}, {"am", True}, {"an", True}, {"auch", True}, {"auf", True}, {"aus", True},
      {"ausser", True}, {"bald", True}, {"bei", True}, {"beim", True}, {"bin", True}, {"bis", True}, {"bist", True}, {"bisschen", True}, {"da", True}, {"dabei", True},
      {"dadurch", True}, {"dafuer", True}, {"dagegen", True}, {"dahinter", True}, {"damit", True}, {"danach", True}, {"daneben", True}, {"dann", True}, {"daran", True}, {"darauf", True},
      {"daraus", True}, {"darin", True}, {"darum", True}, {"darunter", True}, {"darueber", True}, {"das", True}, {"dasselbe", True}, {"davon", True}, {"davor", True}, {"dazu", True},
      {"dazwischen", True}, {"dass", True}, {"dein", True}, {"deine", True}, {"deinem", True}, {"deinen", True}, {"deiner", True}, {"deines", True}, {"dem", True}, {"demselben", True},
      {"den", True}, {"denn", True}, {"der", True}, {"derselben", True}, {"des", True}, {"desselben", True}, {"dessen", True}, {"dich", True}, {"die", True}, {"dies", True},
      {"diese", True}, {"dieselbe", True}, {"dieselben", True}, {"diesem", True}, {"diesen", True}, {"dieser", True}, {"dieses", True}, {"dir", True}, {"doch", True}, {"dort", True},
      {"du", True}, {"ebenso", True}, {"ehe", True}, {"ein", True}, {"eine", True}, {"einem", True}, {"einen", True}, {"einer", True}, {"eines", True}, {"entlang", True},
      {"er", True}, {"es", True}, {"etwa", True}, {"etwas", True}, {"euch", True}, {"euer", True}, {"eure", True}, {"eurem", True}, {"euren", True}, {"eurer", True},
      {"eures", True}, {"fuer", True}, {"fuers", True}, {"ganz", True}, {"gar", True}, {"gegen", True}, {"genau", True}, {"gewesen", True}, {"her", True}, {"herein", True},
      {"herum", True}, {"hin", True}, {"hinter", True}, {"hintern", True}, {"ich", True}, {"ihm", True}, {"ihn", True}, {"ihnen", True}, {"ihr", True}, {"ihre", True},
      {"ihrem", True}, {"ihren", True}, {"ihrer", True}, {"ihres", True}, {"im", True}, {"in", True}, {"ist", True}, {"ja", True}, {"je", True}, {"jedesmal", True},
      {"jedoch", True}, {"jene", True}, {"jenem", True}, {"jenen", True}, {"jener", True}, {"jenes", True}, {"kaum", True}, {"kein", True}, {"keine", True}, {"keinem", True},
      {"keinen", True}, {"keiner", True}, {"keines", True}, {"man", True}, {"mehr", True}, {"mein", True}, {"meine", True}, {"meinem", True}, {"meinen", True}, {"meiner", True},
      {"meines", True}, {"mich", True}, {"mir", True}, {"mit", True}, {"nach", True}, {"nachdem", True}, {"neben", True}, {"nein", True}, {"nicht", True}, {"nichts", True},
      {"noch", True}, {"nun", True}, {"nur", True}, {"naemlich", True}, {"ob", True}, {"ober", True}, {"obgleich", True}, {"oder", True}, {"ohne", True}, {"paar", True},
      {"sehr", True}, {"sei", True}, {"sein", True}, {"seine", True}, {"seinem", True}, {"seinen", True}, {"seiner", True}, {"seines", True}, {"seit", True}, {"seitdem", True},
      {"selbst", True}, {"sich", True}, {"sie", True}, {"sind", True}, {"so", True}, {"sogar", True}, {"solch", True}, {"solche", True}, {"solchem", True}, {"solchen", True},
      {"solcher", True}, {"solches", True}, {"sondern", True}, {"sonst", True}, {"soviel", True}, {"soweit", True}, {"um", True}, {"und", True}, {"uns", True}, {"unser", True},
      {"unsre", True}, {"unsrem", True}, {"unsren", True}, {"unsrer", True}, {"unsres", True}, {"vom", True}, {"von", True}, {"vor", True}, {"war", True}, {"warum", True},
      {"was", True}, {"wegen", True}, {"weil", True}, {"weit", True}, {"welche", True}, {"welchem", True}, {"welchen", True}, {"welcher", True}, {"welches", True}, {"wem", True},
      {"wen", True}, {"wenn", True}, {"wer", True}, {"weshalb", True}, {"wessen", True}, {"wie", True}, {"wir", True}, {"wo", True}, {"womit", True}, {"waehrend", True},
      {"waere", True}, {"waeren", True}, {"zu", True}, {"zum", True}, {"zur", True}, {"zwar", True}, {"zwischen", True}, {"zwischens", True}, {"ueber", True}, {"a", True},
      {"and", True}, {"are", True}, {"as", True}, {"at", True}, {"be", True}, {"but", True}, {"by", True}, {"for", True}, {"if", True}, {"into", True},
      {"is", True}, {"it", True}, {"no", True}, {"not", True}, {"of", True}, {"on", True}, {"or", True}, {"s", True}, {"such", True}, {"t", True},
      {"that", True}, {"the", True}, {"their", True}, {"then", True}, {"there", True}, {"these", True}, {"they", True}, {"this", True}, {"to", True}, {"will", True},
      {"with", True}}
    ' A word not in the table, including an empty string, returns False.
    If stpWrds.ContainsKey(wrd) Then
      Return True
    Else
      Return False
    End If
  End Function
End Class
