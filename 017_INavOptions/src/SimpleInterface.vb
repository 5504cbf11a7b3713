''' <summary>
''' Gives the program one shared, lazily created access point to four OptionList stores (general
''' options, init, InavInit and specific), each indexed by option name. Every getter indexes the
''' matching list by name and returns one field of the OptionValue it gets back. Every setter builds
''' a new OptionValue tagged with an OptionType, fills one field and hands it to that list's
''' SetOption with Nothing as the second argument. Init booleans and numbers are kept as text and
''' converted on each read, and the specific list can only be read here.
''' </summary>
Public Class SimpleInterface
    ''' <summary>
    ''' All four lists are built once, when Default first creates the single instance.
    ''' </summary>
    Private optLst As New OptionList(OptionList.DatabaseType.Options)
    Private initLst As New OptionList(OptionList.DatabaseType.Init)
    Private inavInitLst As New OptionList(OptionList.DatabaseType.InavInit)
    Private specOptLst As New OptionList(OptionList.DatabaseType.Specific)

    Private Shared m_instance As SimpleInterface
    Public Shared ReadOnly Property [Default]() As SimpleInterface
        Get
            ' Created on first use of Default; the Private constructor makes Default the only way
            ' to get an instance.
            If m_instance Is Nothing Then
                m_instance = New SimpleInterface()
            End If
            Return m_instance
        End Get
    End Property
    Private Sub New()

    End Sub

    ' Options
    Default Public Property OptionBool(ByVal optionName As String) As Boolean
        Get
            Return optLst(optionName).ValBool
        End Get
        Set(ByVal value As Boolean)
            ' Each write sends a new OptionValue rather than changing the one the getter returns;
            ' the Bool tag matches the ValBool field filled here.
            Dim opt As New OptionValue(optionName, OptionType.Bool)
            opt.ValBool = value
            Call optLst.SetOption(opt, Nothing)
        End Set
    End Property
    Public Property OptionNum(ByVal optionName As String) As Long
        Get
            Return optLst(optionName).ValNum
        End Get
        Set(ByVal inVal As Long)
            Dim opt As New OptionValue(optionName, OptionType.Number)
            opt.ValNum = inVal
            Call optLst.SetOption(opt, Nothing)
        End Set
    End Property
    Public Property OptionInt(ByVal optionName As String) As Integer
        Get
            Return optLst(optionName).ValInt
        End Get
        Set(ByVal value As Integer)
            ' Tagged Number like OptionNum, but fills ValInt rather than ValNum.
            Dim opt As New OptionValue(optionName, OptionType.Number)
            opt.ValInt = value
            Call optLst.SetOption(opt, Nothing)
        End Set
    End Property
    Public Property OptionText(ByVal optionName As String) As String
        Get
            Return optLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim opt As New OptionValue(optionName, OptionType.Text)
            opt.ValText = inVal
            Call optLst.SetOption(opt, Nothing)
        End Set
    End Property
    Public Property OptionMemo(ByVal optionName As String) As String
        Get
            ' Memo values are read through ValText, the same field OptionText uses.
            Return optLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim opt As New OptionValue(optionName, OptionType.Memo)
            opt.ValText = inVal
            Call optLst.SetOption(opt, Nothing)
        End Set
    End Property

    ' init param
    Public ReadOnly Property InitParamNum(ByVal optionName As String) As Integer
        Get
            Dim retVal As Integer
            Dim valTxt As Integer

            ' TryParse accepts surrounding spaces, so " 7 " gives 7, while "abc" or "99999999999"
            ' (beyond Integer) gives 0.
            If Integer.TryParse(initLst(optionName).ValText, valTxt) Then
                retVal = valTxt
            Else
                retVal = 0
            End If

            Return retVal
        End Get
    End Property
    Public Property InitParamBool(ByVal optionName As String) As Boolean
        Get
            Dim retVal As Boolean

            ' Case and surrounding spaces are ignored, so " TRUE " reads True, while "yes" or "1"
            ' read False.
            If initLst(optionName).ValText.ToLower.Trim.Equals("true") Then
                retVal = True
            Else
                retVal = False
            End If

            Return retVal
        End Get
        Set(ByVal inVal As Boolean)
            Dim opt As OptionValue

            ' Stored as the text "true" or "false" so that the InitParamBool getter reads the same
            ' value back.
            opt = New OptionValue(optionName, OptionType.Text)
            If inVal Then
                opt.ValText = "true"
            Else
                opt.ValText = "false"
            End If

            Call initLst.SetOption(opt, Nothing)
        End Set
    End Property
    Public Property InitParam(ByVal optionName As String) As String
        Get
            Return initLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim opt As OptionValue

            opt = New OptionValue(optionName, OptionType.Text)
            opt.ValText = inVal

            Call initLst.SetOption(opt, Nothing)
        End Set
    End Property

    Public Property InavInitParam(ByVal optionName As String) As String
        Get
            Return inavInitLst(optionName).ValText
        End Get
        Set(ByVal inVal As String)
            Dim opt As OptionValue

            opt = New OptionValue(optionName, OptionType.Text)
            opt.ValText = inVal

            Call inavInitLst.SetOption(opt, Nothing)
        End Set
    End Property
    ''' <summary>
    ''' No setter is offered for the specific list.
    ''' </summary>
    Public ReadOnly Property SpecOption(ByVal optionName As String) As String
        Get
            Return specOptLst(optionName).ValText
        End Get
    End Property
    Public ReadOnly Property InavInitParamLng(ByVal optionName As String) As Long
        Get
            ' Reads the numeric field of the InavInit entry, while InavInitParam reads and writes
            ' its text field.
            Return inavInitLst(optionName).ValNum
        End Get
    End Property
End Class
