' History entry kinds, numbered upward from 1, with MultipleResultCompare fixed at 20.
Namespace History.Entry
	Public Enum EntryType As Long
		PatNumSearch = 1
		Search
		ResultSet
		CitationSearch
		Download
		ResultCompare
		Upload
		CleverSearch
		MultipleResultCompare = 20
   End Enum
End Namespace
