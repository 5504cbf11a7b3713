''' <summary>
''' The ranked applicant groups of the user's own grouping in a result table, filled by
''' TopAppBuilderUserClass: the list of FormTopAppAutoClass without a limit to change.
''' </summary>
Public Class FormTopAppUserClass
    Inherits FormTopAppAutoClass

    Public Sub New()
        MyBase.New()
        TitleLngId = 5022
        cmbTop.Visible = False
        btnChange.Visible = False
        Translate()
    End Sub
End Class
