''' <summary>
''' One of the five choice buttons (OPEN, OR, AND, NOT, NOT) of FormCompareResultSet: a localised
''' SipSimpleButton; the form handles its Click and SizeChanged.
''' </summary>
Public Class ResultSetSelectButton
    Inherits LngSelect.LocalisedControls.SipSimpleButton

End Class
