''' <summary>
''' Carries one patent's display data as public fields: image, title, abstract, full text, and the
''' read, relevance, family and image flags.
''' </summary>
Public Class ViewParameter

	Public Patent As VelneZa.SipPatentMember = Nothing
	Public Image As System.Drawing.Image = Nothing
	Public Title As String = ""
	Public Abstract As String = ""
	Public FullTextLG As String = ""
	Public IsRead As Boolean = False
	Public IsNotRelevant As Boolean = False
	Public IsSameFam As Boolean = False
	Public IsImageVailable As Boolean = False

End Class
