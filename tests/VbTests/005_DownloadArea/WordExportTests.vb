Imports System.Reflection
Imports System.Windows.Forms
Imports DownloadArea
Imports WordExport

''' <summary>
''' The main window's Word export (StartWordExport) hands the dialog its list's GetSelDocIds; before
''' any search that list holds no result. Mono's message box keeps its message in msgbox_text.
''' </summary>
Public Class WordExportTests

    <Fact>
    Public Sub ExportBeforeAnySearchAsksToSelectAPatent()
        Dim docx As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".docx")
        Dim message As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim shown As String = Nothing
        Using list As New SipResultList, frm As New FormWordExport, close As New Timer With {.Interval = 200}
            FormWordExport.SelectedDocIds = AddressOf list.GetSelDocIds
            AddHandler close.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType() Is message.DeclaringType).ToList()
                                           shown = CStr(message.GetValue(box))
                                           box.Close()
                                       Next
                                   End Sub
            frm.Show()
            close.Start()
            frm.Export(docx)
        End Using
        Assert.Equal(LngSelect.My.Resources.strings.pleaseSelectAPatent, shown)
        Assert.False(File.Exists(docx))
    End Sub
End Class
