' Holds one full-text language option for the options UI. The constructor takes a language code
' and a machine-translation flag. It stores the code upper-cased and builds a display name whose
' wording follows the UI language: English when LngSelect.ExtendedInterface.Language is "en",
' German for any other value. When the flag is set, it appends a machine-translation note in the
' same UI language. Equality compares the code and the display name without regard to case, and
' FulltextValueComparer sorts instances by display name.
Imports Common.Diagnostics
Imports LngSelect

Public Class FulltextValue

    ''' <summary>
    ''' Always upper-cased by the constructor, so the empty initial value is replaced on every
    ''' construction.
    ''' </summary>
    Private _lg As String = ""
    ''' <summary>
    ''' Localized display text, including the machine-translation suffix when IsMt is set.
    ''' </summary>
    Private _language As String
    ''' <summary>
    ''' Equals never reads this flag directly, but it changes Language through the suffix, so two
    ''' values that differ only in IsMt are not equal.
    ''' </summary>
    Private _isMt As Boolean

    Public ReadOnly Property Lg As String
        Get
            Return _lg
        End Get
    End Property

    Public ReadOnly Property Language As String
        Get
            Return _language
        End Get
    End Property

    Public ReadOnly Property IsMt As Boolean
        Get
            Return _isMt
        End Get
    End Property

    ''' <summary>
    ''' The lg argument must not be Nothing, because the first call on it would throw. For example,
    ''' lg "fr" with isMt True under English UI gives Lg "FR" and Language "French
    ''' (Machinetranslation)".
    ''' </summary>
    Public Sub New(lg As String, isMt As Boolean)
        Me._lg = lg.ToUpper()
        Me._isMt = isMt
        ' The UI language is read only once, at construction. An instance keeps its wording even
        ' if the UI language changes later. Any value other than "en", in any case, takes the
        ' German branch.
        Select Case LngSelect.ExtendedInterface.Language.ToLower()
            Case "en"
                ' Codes are matched in lower case, so "FR", "Fr" and "fr" all give the same name.
                Select Case lg.ToLower()
                    Case "ar"
                        Me._language = "Arabic"
                    Case "bs"
                        Me._language = "Bosnian"
                    Case "cs"
                        Me._language = "Czech"
                    Case "da"
                        Me._language = "Danish"
                    Case "de"
                        Me._language = "German"
                    Case "en"
                        Me._language = "English"
                    Case "el"
                        Me._language = "Greek"
                    Case "es"
                        Me._language = "Spanish"
                    Case "et"
                        Me._language = "Estonian"
                    Case "fi"
                        Me._language = "Finnish"
                    Case "fr"
                        Me._language = "French"
                    Case "hr"
                        Me._language = "Croatian"
                    Case "id"
                        Me._language = "Indonesian"
                    Case "is"
                        Me._language = "Icelandic"
                    Case "it"
                        Me._language = "Italian"
                    Case "ja"
                        Me._language = "Japanese"
                    Case "ko"
                        Me._language = "Korean"
                    Case "lt"
                        Me._language = "Lithuanian"
                    Case "lv"
                        Me._language = "Latvian"
                    Case "mo"
                        Me._language = "Moldavian"
                    Case "nl"
                        Me._language = "Dutch"
                    Case "no"
                        Me._language = "Norwegian"
                    Case "pl"
                        Me._language = "Polish"
                    Case "pt"
                        Me._language = "Portuguese"
                    Case "ro"
                        Me._language = "Romanian"
                    Case "ru"
                        Me._language = "Russian"
                    Case "sh"
                        Me._language = "Serbo-Croatian"
                    Case "sk"
                        Me._language = "Slovak"
                    Case "sl"
                        Me._language = "Slovenian"
                    Case "sr"
                        Me._language = "Serbian"
                    Case "sv"
                        Me._language = "Swedish"
                    Case "tr"
                        Me._language = "Turkish"
                    Case "zh"
                        Me._language = "Chinese"
                    ' An unknown code, for example "xx", gets placeholder text, and the error is
                    ' reported rather than thrown. Construction finishes and the instance stays
                    ' usable.
                    Case Else
                        Me._language = "Language not available"
                        ErrorReporting.ReportError(New Exception("Sprache in den Options nicht erkannt lg: " & lg))
                End Select
            ' This table mirrors the English one code for code, with German names.
            Case Else
                Select Case lg.ToLower()
                    Case "ar"
                        Me._language = "Arabisch"
                    Case "bs"
                        Me._language = "Bosnisch"
                    Case "cs"
                        Me._language = "Tschechisch"
                    Case "da"
                        Me._language = "Dänisch"
                    Case "de"
                        Me._language = "Deutsch"
                    Case "en"
                        Me._language = "Englisch"
                    Case "el"
                        Me._language = "Griechisch"
                    Case "es"
                        Me._language = "Spanisch"
                    Case "et"
                        Me._language = "Estnisch"
                    Case "fi"
                        Me._language = "Finnisch"
                    Case "fr"
                        Me._language = "Französisch"
                    Case "hr"
                        Me._language = "Kroatisch"
                    Case "id"
                        Me._language = "Indonesisch"
                    Case "is"
                        Me._language = "Isländisch"
                    Case "it"
                        Me._language = "Italienisch"
                    Case "ja"
                        Me._language = "Japanisch"
                    Case "ko"
                        Me._language = "Koreanisch"
                    Case "lt"
                        Me._language = "Litauisch"
                    Case "lv"
                        Me._language = "Lettisch"
                    Case "mo"
                        Me._language = "Moldawisch"
                    Case "nl"
                        Me._language = "Holländisch"
                    Case "no"
                        Me._language = "Norwegisch"
                    Case "pl"
                        Me._language = "Polnisch"
                    Case "pt"
                        Me._language = "Portugiesisch"
                    Case "ro"
                        Me._language = "Rumänisch"
                    Case "ru"
                        Me._language = "Russisch"
                    Case "sh"
                        Me._language = "Serbokroatisch"
                    Case "sk"
                        Me._language = "Slowakisch"
                    Case "sl"
                        Me._language = "Slowenisch"
                    Case "sr"
                        Me._language = "Serbisch"
                    Case "sv"
                        Me._language = "Schwedisch"
                    Case "tr"
                        Me._language = "Türkisch"
                    Case "zh"
                        Me._language = "Chinesisch"
                    Case Else
                        Me._language = "Sprache nicht verfügbar"
                        ErrorReporting.ReportError(New Exception("Sprache in den Options nicht erkannt lg: " & lg))

                End Select

        End Select
        ' The suffix language is chosen by a separate check of the UI language, and it is added to
        ' the placeholder text too.
        If isMt Then
            Select Case LngSelect.ExtendedInterface.Language.ToLower()
                Case "en"
                    Me._language &= " (Machinetranslation)"
                Case Else
                    Me._language &= " (Maschinenübersetzung)"

            End Select
        End If


    End Sub


    ''' <summary>
    ''' Returns False for Nothing or for any object that is not a FulltextValue. Otherwise it
    ''' compares Lg and Language without regard to case.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim data As FulltextValue
        data = TryCast(obj, FulltextValue)
        If (data Is Nothing) Then
            Return False
        End If
        ' For example, "de" built twice under the same UI language gives equal values. Under
        ' different UI languages the names differ ("German" and "Deutsch"), so the values are not
        ' equal.
        If data.Lg.ToUpper() = Me.Lg.ToUpper() And data.Language.ToUpper() = Me.Language.ToUpper() Then
            Return True
        Else
            Return False
        End If


    End Function

End Class
