' Names document text sections and, as combinable bit flags, the parts a download fetches; several
' alias names share one value.
Namespace DocDataDownload
	Public Enum TextType
		Title = 1
		Abstract = 2
		Claims = 3
		Description = 4
	End Enum

	<Flags()> _
	Public Enum DownloadParameter
		None = 0
		Image = 1
		Title = 2
		Abstract = 4
		Claims = 8
		Description = 16
		Applicant = 32
		Inventor = 64
		IPC = 128
		Family = 256
		Biblio = 512
		Comment = 1024
		Segment = 2048
		DocCmtStat = 4096
		AddFldVal = 8192
		FullTextLG = 16384
		DocumentLink = 32768
		SegmentAssignment = 65536
		OriginalApplicant = 131072
		Citations = 262144
		''' <summary>
		''' Title, Abstract, Claims and Description together: 2 + 4 + 8 + 16 = 30.
		''' </summary>
		FullText = Abstract Or Claims Or Description Or Title
		''' <summary>
		''' The highest single bit, 262144.
		''' </summary>
		MaxValue = Citations
		Family_PatentList = Family
		AddFields = AddFldVal
		DocComments = DocCmtStat
		FullText_Titel = Title
		FullText_Abstract = Abstract
		CorpAbstract = Comment
	End Enum
End Namespace
