' Declares an empty Parser class with no members.
Namespace User.XML

Public Class Parser

End Class
End Namespace
