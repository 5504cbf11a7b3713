''' <summary>
''' Base of the program's main windows (main overview, patent view, export and progress forms):
''' a SipSimpleForm, which keeps the window position and relays key combinations.
''' </summary>
Public Class InavBaseForm
    Inherits Common.Forms.SipSimpleForm

    ''' <summary>
    ''' Called by a subclass from its Load handler before its own start-up. The key input of the
    ''' base form is set up by then. False in design mode, where no start-up must run.
    ''' </summary>
    Protected Function InitForm() As Boolean
        Return Not DesignMode
    End Function
End Class
