' A composite date input built from three single-line text boxes for day, month and year, each
' with a small caption label above it, laid out left to right with thin spacer panels between
' them. Callers fill it with SetDate or Clear, check it with IsEmpty and IsDateOk, and only then
' read it with GetDate, because GetDate converts the text directly and throws if the parts are not
' a real date. Validation and conversion both strip dots, colons and commas and trim spaces before
' parsing, so typed separators do not change the result.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports Common.Controls

Public Class DateField
    Inherits Panel

    Private WithEvents txtDay As New SipFlatTextBox
    Private WithEvents txtMonth As New SipFlatTextBox
    Private WithEvents txtYear As New SipFlatTextBox

    Private lblDay As New System.Windows.Forms.Label()
    Private lblMonth As New System.Windows.Forms.Label()
    Private lblYear As New System.Windows.Forms.Label()

    Private pnlDay As New System.Windows.Forms.Panel()
    Private pnlMonth As New System.Windows.Forms.Panel()
    Private pnlYear As New System.Windows.Forms.Panel()

    Private pnlSep1 As New System.Windows.Forms.Panel()
    Private pnlSep2 As New System.Windows.Forms.Panel()

    Public Sub New()
        MyBase.New()

        MyBase.Height = 45

        Me.lblDay.Text = Glob(1597)  'Day
        Me.lblMonth.Text = Glob(1598)  'Month
        Me.lblYear.Text = Glob(1599)   'Year

        Me.lblDay.Font = New Font(Me.lblDay.Font.FontFamily, 7.5F, FontStyle.Regular)
        Me.lblMonth.Font = Me.lblDay.Font
        Me.lblYear.Font = Me.lblDay.Font

        Me.txtDay.Name = "txtDay"
        Me.txtMonth.Name = "txtMonth"
        Me.txtYear.Name = "txtYear"

        Me.txtDay.ScrollBars = SipFlatTextBox.SipScrollBars.None
        Me.txtMonth.ScrollBars = SipFlatTextBox.SipScrollBars.None
        Me.txtYear.ScrollBars = SipFlatTextBox.SipScrollBars.None


        Me.txtDay.Multiline = False
        Me.txtMonth.Multiline = False
        Me.txtYear.Multiline = False

        Me.txtDay.TextBoxWhiteBorder = 1
        Me.txtMonth.TextBoxWhiteBorder = 1
        Me.txtYear.TextBoxWhiteBorder = 1

        Me.lblDay.Size = New Size(25, 15)
        Me.lblMonth.Size = New Size(25, 15)
        Me.lblYear.Size = New Size(70, 15)

        Me.lblDay.Dock = DockStyle.Top
        Me.lblMonth.Dock = DockStyle.Top
        Me.lblYear.Dock = DockStyle.Top

        Me.txtDay.Dock = DockStyle.Fill
        Me.txtMonth.Dock = DockStyle.Fill
        Me.txtYear.Dock = DockStyle.Fill

        Me.pnlDay.Dock = DockStyle.Left
        Me.pnlMonth.Dock = DockStyle.Left
        Me.pnlYear.Dock = DockStyle.Fill

        Me.pnlDay.Size = New Size(25, 15)
        Me.pnlMonth.Size = New Size(25, 15)
        Me.pnlYear.Size = New Size(25, 15)

        Me.pnlSep1.Dock = DockStyle.Left
        Me.pnlSep2.Dock = DockStyle.Left

        Me.pnlSep1.Size = New Size(2, 15)
        Me.pnlSep2.Size = New Size(2, 15)

        ' Within each column the label is added after the text box, so the Top-docked label is
        ' laid out first and the Fill text box takes the space below it.
        Me.pnlDay.Controls.Add(Me.txtDay)
        Me.pnlDay.Controls.Add(Me.lblDay)

        Me.pnlMonth.Controls.Add(Me.txtMonth)
        Me.pnlMonth.Controls.Add(Me.lblMonth)

        Me.pnlYear.Controls.Add(Me.txtYear)
        Me.pnlYear.Controls.Add(Me.lblYear)

        ' Docking lays out the last-added control first, so pnlDay ends up leftmost, followed by
        ' pnlSep1, pnlMonth and pnlSep2, and pnlYear fills whatever width is left.
        Me.Controls.Add(Me.pnlYear)
        Me.Controls.Add(Me.pnlSep2)
        Me.Controls.Add(Me.pnlMonth)
        Me.Controls.Add(Me.pnlSep1)
        Me.Controls.Add(Me.pnlDay)

        ' Tab order runs day, month, year regardless of the reverse order in which the panels were
        ' added.
        Me.pnlDay.TabIndex = 1
        Me.pnlMonth.TabIndex = 2
        Me.pnlYear.TabIndex = 3

    End Sub

    Public Sub Clear()
        Me.txtDay.Text = ""
        Me.txtMonth.Text = ""
        Me.txtYear.Text = ""
    End Sub

    Public Sub SetEnabled(ByVal isEnabled As Boolean)
        Me.txtDay.SetEnabledAdv(isEnabled, Color.DimGray)
        Me.txtMonth.SetEnabledAdv(isEnabled, Color.DimGray)
        Me.txtYear.SetEnabledAdv(isEnabled, Color.DimGray)
    End Sub

    Public Function IsDateOk() As Boolean

        Dim isOk As Boolean = False


        ' The range checks alone would accept day 31 in any month, so the calendar check below is
        ' still needed.
        isOk = FieldIsValid(txtDay, 1) And FieldIsValid(txtMonth, 2) _
        And FieldIsValid(txtYear, 3)
        If isOk Then
            ' Compares the day with the real month length, e.g. day 29, month 2, year 2023 gives
            ' 28 days and fails, while year 2024 gives 29 and passes.
            isOk = FieldValue(txtDay) <= Date.DaysInMonth(FieldValue(txtYear), FieldValue(txtMonth))
        End If

        Return isOk
    End Function
    Public Function GetDate() As Date
        Dim outDate As Date
        ' Call only after IsDateOk. This reads the text with the same separator stripping
        ' FieldIsValid does.
        outDate = New Date(FieldValue(Me.txtYear), FieldValue(Me.txtMonth), FieldValue(Me.txtDay))

        Return outDate
    End Function

    Private Shared Function FieldValue(ByVal inField As SipFlatTextBox) As Integer
        ' Throws if the stripped text is not an integer, e.g. "1.995" becomes "1995" but "abc"
        ' raises an exception.
        Return Convert.ToInt32(inField.Text.Replace(".", "").Replace(":", "").Replace(",", "").Trim())
    End Function

    Public Sub SetDate(ByVal inDate As Date)

        ' Numbers are written without leading zeros, e.g. 5 rather than 05, and a year below 1000
        ' produces fewer than four digits, which FieldIsValid then rejects.
        Me.txtDay.Text = inDate.Day.ToString()
        Me.txtMonth.Text = inDate.Month.ToString()
        Me.txtYear.Text = inDate.Year.ToString()

    End Sub
    Public Function IsEmpty() As Boolean
        ' Returns True when any single part is blank, not only when all three are.
        If (String.IsNullOrWhiteSpace(Me.txtDay.Text) OrElse String.IsNullOrWhiteSpace(Me.txtMonth.Text) OrElse String.IsNullOrWhiteSpace(Me.txtYear.Text)) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The type codes are 1 for day, 2 for month and 3 for year; any other code accepts every
    ''' non-empty numeric text.
    ''' </summary>
    Public Shared Function FieldIsValid(ByVal inField As SipFlatTextBox, ByVal type As Long) As Boolean

        ' Day = 1,
        'Month = 2,
        'Year = 3
        Dim isOk As Boolean = True
        Dim fieldText As String = inField.Text.Replace(".", "").Replace(":", "").Replace(",", "").Trim()
        Dim value As Integer = 0

        Try
            If fieldText.Trim().Length = 0 Then
                isOk = False

            Else
                ' IsNumeric accepts forms that Convert.ToInt32 rejects or overflows on, such as
                ' exponents or very large numbers; those exceptions reach the Catch and make the
                ' field invalid.
                If (IsNumeric(fieldText)) Then
                    value = Convert.ToInt32(fieldText)

                    If (type = 1) Then
                        If (Not (value > 0 And value < 32)) Then
                            isOk = False
                        End If    ' Not day of the month
                    ElseIf (type = 2) Then
                        If (Not (value > 0 And value < 13)) Then
                            isOk = False
                        End If    ' not month between 1 and 12
                    ElseIf (type = 3) Then
                        ' Digits are counted on the parsed value, so "0999" becomes 999 and fails;
                        ' only 1000 to 9999 pass.
                        If (value.ToString().Length <> 4) Then
                            isOk = False
                        End If    ' year has 4 digit
                    End If
                Else
                    isOk = False
                End If   ' not numeric

            End If     ' else not 0 length

        Catch ex As Exception
            isOk = False
        End Try
        Return isOk
    End Function

End Class
