Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Typed access to the images in Resources.resx (blank placeholders for the missing art).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DownloadArea.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(ByVal name As String) As System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property And1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("And1")
            End Get
        End Property

        Friend ReadOnly Property appl() As System.Drawing.Bitmap
            Get
                Return GetBitmap("appl")
            End Get
        End Property

        Friend ReadOnly Property ApplicantPerYear() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ApplicantPerYear")
            End Get
        End Property

        Friend ReadOnly Property ArrowDown() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowDown")
            End Get
        End Property

        Friend ReadOnly Property ArrowDown1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowDown1")
            End Get
        End Property

        Friend ReadOnly Property ArrowDownF1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowDownF1")
            End Get
        End Property

        Friend ReadOnly Property ArrowLeft() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowLeft")
            End Get
        End Property

        Friend ReadOnly Property ArrowRight() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowRight")
            End Get
        End Property

        Friend ReadOnly Property ArrowUp() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowUp")
            End Get
        End Property

        Friend ReadOnly Property ArrowUp1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowUp1")
            End Get
        End Property

        Friend ReadOnly Property ArrowUpF1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ArrowUpF1")
            End Get
        End Property

        Friend ReadOnly Property AssignFolder() As System.Drawing.Bitmap
            Get
                Return GetBitmap("AssignFolder")
            End Get
        End Property

        Friend ReadOnly Property back() As System.Drawing.Bitmap
            Get
                Return GetBitmap("back")
            End Get
        End Property

        Friend ReadOnly Property blue() As System.Drawing.Bitmap
            Get
                Return GetBitmap("blue")
            End Get
        End Property

        Friend ReadOnly Property CcPerYear() As System.Drawing.Bitmap
            Get
                Return GetBitmap("CcPerYear")
            End Get
        End Property

        Friend ReadOnly Property ChangelogIcon() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ChangelogIcon")
            End Get
        End Property

        Friend ReadOnly Property check() As System.Drawing.Bitmap
            Get
                Return GetBitmap("check")
            End Get
        End Property

        Friend ReadOnly Property Checked() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Checked")
            End Get
        End Property

        Friend ReadOnly Property citations() As System.Drawing.Bitmap
            Get
                Return GetBitmap("citations")
            End Get
        End Property

        Friend ReadOnly Property citTree() As System.Drawing.Bitmap
            Get
                Return GetBitmap("citTree")
            End Get
        End Property

        Friend ReadOnly Property clearlist() As System.Drawing.Bitmap
            Get
                Return GetBitmap("clearlist")
            End Get
        End Property

        Friend ReadOnly Property clock() As System.Drawing.Bitmap
            Get
                Return GetBitmap("clock")
            End Get
        End Property

        Friend ReadOnly Property Close_16() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Close_16")
            End Get
        End Property

        Friend ReadOnly Property Comment() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Comment")
            End Get
        End Property

        Friend ReadOnly Property copy() As System.Drawing.Bitmap
            Get
                Return GetBitmap("copy")
            End Get
        End Property

        Friend ReadOnly Property CSV_File() As System.Drawing.Bitmap
            Get
                Return GetBitmap("CSV_File")
            End Get
        End Property

        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Return GetBitmap("delete")
            End Get
        End Property

        Friend ReadOnly Property diagram4() As System.Drawing.Bitmap
            Get
                Return GetBitmap("diagram4")
            End Get
        End Property

        Friend ReadOnly Property dooropenin() As System.Drawing.Bitmap
            Get
                Return GetBitmap("dooropenin")
            End Get
        End Property

        Friend ReadOnly Property dragdrop() As System.Drawing.Bitmap
            Get
                Return GetBitmap("dragdrop")
            End Get
        End Property

        Friend ReadOnly Property E_Mail_16() As System.Drawing.Bitmap
            Get
                Return GetBitmap("E_Mail_16")
            End Get
        End Property

        Friend ReadOnly Property Edit_16() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Edit_16")
            End Get
        End Property

        Friend ReadOnly Property EmptyPicture() As System.Drawing.Bitmap
            Get
                Return GetBitmap("EmptyPicture")
            End Get
        End Property

        Friend ReadOnly Property EmptyStatus() As System.Drawing.Bitmap
            Get
                Return GetBitmap("EmptyStatus")
            End Get
        End Property

        Friend ReadOnly Property EvaluationPie() As System.Drawing.Bitmap
            Get
                Return GetBitmap("EvaluationPie")
            End Get
        End Property

        Friend ReadOnly Property Excel_Export() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Excel_Export")
            End Get
        End Property

        Friend ReadOnly Property famChart() As System.Drawing.Bitmap
            Get
                Return GetBitmap("famChart")
            End Get
        End Property

        Friend ReadOnly Property FamsPerSeg() As System.Drawing.Bitmap
            Get
                Return GetBitmap("FamsPerSeg")
            End Get
        End Property

        Friend ReadOnly Property FamsPerSegPerYear() As System.Drawing.Bitmap
            Get
                Return GetBitmap("FamsPerSegPerYear")
            End Get
        End Property

        Friend ReadOnly Property File_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("File_20")
            End Get
        End Property

        Friend ReadOnly Property File_Export() As System.Drawing.Bitmap
            Get
                Return GetBitmap("File_Export")
            End Get
        End Property

        Friend ReadOnly Property File_Light_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("File_Light_20")
            End Get
        End Property

        Friend ReadOnly Property forward() As System.Drawing.Bitmap
            Get
                Return GetBitmap("forward")
            End Get
        End Property

        Friend ReadOnly Property history() As System.Drawing.Bitmap
            Get
                Return GetBitmap("history")
            End Get
        End Property

        Friend ReadOnly Property HL() As System.Drawing.Bitmap
            Get
                Return GetBitmap("HL")
            End Get
        End Property

        Friend ReadOnly Property Info() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Info")
            End Get
        End Property

        Friend ReadOnly Property listView() As System.Drawing.Bitmap
            Get
                Return GetBitmap("listView")
            End Get
        End Property

        Friend ReadOnly Property LogOFF() As System.Drawing.Bitmap
            Get
                Return GetBitmap("LogOFF")
            End Get
        End Property

        Friend ReadOnly Property magnifier() As System.Drawing.Bitmap
            Get
                Return GetBitmap("magnifier")
            End Get
        End Property

        Friend ReadOnly Property magnifier__pencil() As System.Drawing.Bitmap
            Get
                Return GetBitmap("magnifier__pencil")
            End Get
        End Property

        Friend ReadOnly Property nextp() As System.Drawing.Bitmap
            Get
                Return GetBitmap("nextp")
            End Get
        End Property

        Friend ReadOnly Property Not1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Not1")
            End Get
        End Property

        Friend ReadOnly Property Not2() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Not2")
            End Get
        End Property

        Friend ReadOnly Property NotRel_13() As System.Drawing.Bitmap
            Get
                Return GetBitmap("NotRel_13")
            End Get
        End Property

        Friend ReadOnly Property Open1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Open1")
            End Get
        End Property

        Friend ReadOnly Property Options() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Options")
            End Get
        End Property

        Friend ReadOnly Property Or1() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Or1")
            End Get
        End Property

        Friend ReadOnly Property PasswordLock() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PasswordLock")
            End Get
        End Property

        Friend ReadOnly Property patentView() As System.Drawing.Bitmap
            Get
                Return GetBitmap("patentView")
            End Get
        End Property

        Friend ReadOnly Property patNo() As System.Drawing.Bitmap
            Get
                Return GetBitmap("patNo")
            End Get
        End Property

        Friend ReadOnly Property PatPerYear() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PatPerYear")
            End Get
        End Property

        Friend ReadOnly Property pause() As System.Drawing.Bitmap
            Get
                Return GetBitmap("pause")
            End Get
        End Property

        Friend ReadOnly Property PDF_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PDF_20")
            End Get
        End Property

        Friend ReadOnly Property PDF_20_Gray() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PDF_20_Gray")
            End Get
        End Property

        Friend ReadOnly Property PieChart() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PieChart")
            End Get
        End Property

        Friend ReadOnly Property play() As System.Drawing.Bitmap
            Get
                Return GetBitmap("play")
            End Get
        End Property

        Friend ReadOnly Property Plus_Loupe() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Plus_Loupe")
            End Get
        End Property

        Friend ReadOnly Property publicSegments() As System.Drawing.Bitmap
            Get
                Return GetBitmap("publicSegments")
            End Get
        End Property

        Friend ReadOnly Property Question() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Question")
            End Get
        End Property

        Friend ReadOnly Property Read_13() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Read_13")
            End Get
        End Property

        Friend ReadOnly Property RS_Dead_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RS_Dead_20")
            End Get
        End Property

        Friend ReadOnly Property RS_Granted_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RS_Granted_20")
            End Get
        End Property

        Friend ReadOnly Property RS_NotSpec_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RS_NotSpec_20")
            End Get
        End Property

        Friend ReadOnly Property RS_Published_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RS_Published_20")
            End Get
        End Property

        Friend ReadOnly Property RS_Utility_20() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RS_Utility_20")
            End Get
        End Property

        Friend ReadOnly Property RsPie() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RsPie")
            End Get
        End Property

        Friend ReadOnly Property set_2() As System.Drawing.Bitmap
            Get
                Return GetBitmap("set_2")
            End Get
        End Property

        Friend ReadOnly Property set_3() As System.Drawing.Bitmap
            Get
                Return GetBitmap("set_3")
            End Get
        End Property

        Friend ReadOnly Property setToTop() As System.Drawing.Bitmap
            Get
                Return GetBitmap("setToTop")
            End Get
        End Property

        Friend ReadOnly Property SimpleFolder() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SimpleFolder")
            End Get
        End Property

        Friend ReadOnly Property SimpleFolderAssign() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SimpleFolderAssign")
            End Get
        End Property

        Friend ReadOnly Property SipStar() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SipStar")
            End Get
        End Property

        Friend ReadOnly Property sort() As System.Drawing.Bitmap
            Get
                Return GetBitmap("sort")
            End Get
        End Property

        Friend ReadOnly Property SortArrowD() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SortArrowD")
            End Get
        End Property

        Friend ReadOnly Property SortArrowDisabled() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SortArrowDisabled")
            End Get
        End Property

        Friend ReadOnly Property SortArrowU() As System.Drawing.Bitmap
            Get
                Return GetBitmap("SortArrowU")
            End Get
        End Property

        Friend ReadOnly Property sql_join() As System.Drawing.Bitmap
            Get
                Return GetBitmap("sql_join")
            End Get
        End Property

        Friend ReadOnly Property startPage() As System.Drawing.Bitmap
            Get
                Return GetBitmap("startPage")
            End Get
        End Property

        Friend ReadOnly Property TippImage_Question() As System.Drawing.Bitmap
            Get
                Return GetBitmap("TippImage_Question")
            End Get
        End Property

        Friend ReadOnly Property tree() As System.Drawing.Bitmap
            Get
                Return GetBitmap("tree")
            End Get
        End Property

        Friend ReadOnly Property Unchecked() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Unchecked")
            End Get
        End Property

        Friend ReadOnly Property Unread_13() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Unread_13")
            End Get
        End Property

        Friend ReadOnly Property WaitPicture() As System.Drawing.Bitmap
            Get
                Return GetBitmap("WaitPicture")
            End Get
        End Property

        Friend ReadOnly Property Word_Export() As System.Drawing.Bitmap
            Get
                Return GetBitmap("Word_Export")
            End Get
        End Property

        Friend ReadOnly Property WordStat() As System.Drawing.Bitmap
            Get
                Return GetBitmap("WordStat")
            End Get
        End Property

        Friend ReadOnly Property ZoomLoupe() As System.Drawing.Bitmap
            Get
                Return GetBitmap("ZoomLoupe")
            End Get
        End Property

    End Module
End Namespace
