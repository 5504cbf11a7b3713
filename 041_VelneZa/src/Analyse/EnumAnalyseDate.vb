' Enumerations choosing which date, applicant classification or country set an analysis uses.
Imports LngSelect

Namespace Analyse

Public Enum AnalyseDate
	Filed
	Published
	Granted
	Priority
	FirstPublished
	NOTSET
End Enum

Public Enum ApplicantAnalise
   AutomaticClassification
   UserClassification
End Enum

Public Enum CountryAnalise
	Countrys
	PrioCountrys
	NamedCountrys
End Enum

End Namespace
