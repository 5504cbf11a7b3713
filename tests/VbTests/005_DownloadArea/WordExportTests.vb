Imports System.Reflection
Imports System.Windows.Forms
Imports DownloadArea
Imports WordExport

''' <summary>
''' The main window's Word export (StartWordExport) hands the dialog its list's GetSelDocIds; before
''' any search that list holds no result.
''' </summary>
Public Class WordExportTests

    ''' <summary>
    ''' On each tick of close, closes the message boxes that show and adds their messages to shown.
    ''' Mono's message box keeps its message in msgbox_text.
    ''' </summary>
    Friend Shared Sub CloseMessageBoxes(ByVal close As Timer, ByVal shown As List(Of String))
        Dim message As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        AddHandler close.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType() Is message.DeclaringType).ToList()
                                       shown.Add(CStr(message.GetValue(box)))
                                       box.Close()
                                   Next
                               End Sub
    End Sub

    <Fact>
    Public Sub ExportBeforeAnySearchAsksToSelectAPatent()
        Dim docx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Dim shown As New List(Of String)
        Using list As New SipResultList, frm As New FormWordExport, close As New Timer With {.Interval = 200}
            FormWordExport.SelectedDocIds = AddressOf list.GetSelDocIds
            CloseMessageBoxes(close, shown)
            frm.Show()
            close.Start()
            frm.Export(docx)
        End Using
        Assert.Equal(LngSelect.My.Resources.strings.pleaseSelectAPatent, shown.LastOrDefault())
        Assert.False(File.Exists(docx))
    End Sub
End Class
