''' <summary>
''' Value kinds an option carries; Text and Memo both hold strings.
''' </summary>
Public Enum OptionType
    Number = 1
    Text = 2
    Memo = 3
    Bool = 4
End Enum
