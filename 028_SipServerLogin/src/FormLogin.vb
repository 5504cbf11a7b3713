' Shows the login dialog of a Windows Forms client and signs the user in against a server. On load
' it stops when another instance already holds a named mutex, sets up logging and key shortcuts,
' offers updates, fills the user and password fields from saved options, shows server downtime and
' a logo, and may log in at once when auto-login is on. A login is queued onto the UI thread; it
' sends the credentials and a numeric client version, then builds user, network and shared objects
' from the returned XML and saves the name, password and checkbox choices. The caller reads the
' outcome from ShowDialog; in download-area mode the form starts the download area or ends the
' process itself.
Imports System.Deployment.Application
Imports VelneZa.ServerObject
Imports LngSelect.LocalisationDb.Translations
Imports IxsaLix.Types
Imports VelneZa

Public Class FormLogin
	Inherits Common.Forms.SipSimpleForm

	''' <summary>
	''' Named in the session-local namespace. The process that first creates it owns it from
	''' construction, so its later WaitOne succeeds as a recursive acquire and ReleaseMutex drops
	''' only that extra count, keeping the original ownership. In a second process the mutex already
	''' exists, ownership is not granted, and the zero-timeout wait fails.
	''' </summary>
	Private Shared mutex As New System.Threading.Mutex(True, "Local\{8F6F0AC4-B9A1-45fd-A8CF-72F04E6BDE8F}")
	''' <summary>
	''' Placeholder user until INVOKE_StartLogin stores the user the server returned; SaveOptions
	''' and SavePW read the name and password through UserInfo, that is, from this field.
	''' </summary>
	Private meUserInfo As User = New User(-99, "<NotSet>")
	Private meSaveUserName As Boolean = False
	Private meSaveUserPw As Boolean = False
	Private meAutoLogin As Boolean = False
	Private usrPwLs As Hashtable = Nothing
	''' <summary>
	''' True when the password text changed after the last pick of a saved user; SaveOptions passes
	''' it to SavePW to decide whether to ask before storing the password.
	''' </summary>
	Private usrPwCnfrm As Boolean = False
	''' <summary>
	''' When True, a cancelled login kills the process and a successful one opens the download area;
	''' otherwise the form only hides and the caller reads the result from ShowDialog.
	''' </summary>
	Private meStartDownloadArea As Boolean = True
	Private meLoginResult As LoginResult = LoginResult.NotSet
  Private MYMSG As Integer = 0

  Public Shadows Function ShowDialog() As LoginResult

    Return ShowDialog(Nothing, True)

  End Function

	''' <summary>
	''' Stores the mode before the base dialog runs, because the Load handler reads it to force
	''' saving the user name. The result is returned after the modal dialog ends, so it is whatever
	''' the login or cancel paths set, or NotSet if neither ran.
	''' </summary>
	Public Shadows Function ShowDialog(ByVal ownForm As Form, ByVal inStartDownloadArea As Boolean) As LoginResult

		meStartDownloadArea = inStartDownloadArea
		If ownForm Is Nothing Then
			MyBase.ShowDialog()
		Else
			MyBase.ShowDialog(ownForm)
		End If
		ShowDialog = meLoginResult

	End Function

	Public Property SaveUserName() As Boolean
		Get
			SaveUserName = meSaveUserName
		End Get
		Set(ByVal value As Boolean)
			meSaveUserName = value
		End Set
	End Property

	Public Property SaveUserPassword() As Boolean
		Get
			SaveUserPassword = meSaveUserPw
		End Get
		Set(ByVal value As Boolean)
			meSaveUserPw = value
		End Set
	End Property

	Public Property AutoLogin() As Boolean
		Get
			AutoLogin = meAutoLogin
		End Get
		Set(ByVal value As Boolean)
			meAutoLogin = value
		End Set
	End Property

	Public ReadOnly Property UserInfo() As User
		Get
			UserInfo = meUserInfo
		End Get
	End Property

	''' <summary>
	''' Setting the ByRef string to empty hands an empty message back to the raiser once the box has
	''' been shown.
	''' </summary>
	Private Sub FormLogin_WindowMessageReceived(ByRef msg As String) Handles Me.WindowMessageReceived
		If msg.Length > 0 Then
			MsgBox(msg)
			msg = ""
		End If
	End Sub

	Private Sub FormLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    Try
      ' If the wait fails, the message is shown and Application.Exit is called; Exit Sub then
      ' skips the rest of the initialisation.
      If mutex.WaitOne(TimeSpan.Zero, True) Then
        mutex.ReleaseMutex()
      Else
        Dim drb As New Common.Forms.DialogBox
        drb.ShowOk("The Invention Navigator Portable is already running!", "SIP")
        Application.Exit()
        Exit Sub
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      MsgBox(ex.Message)
    End Try

    Try ' initialisation

      DeleteTempPath()

      'initialise logging
      Common.Diagnostics.Log.Active = Glob.Options.LoggingActive
      Common.Diagnostics.Log.LogDirectory = New INavOptions.TempDirectory().Directory
      Log("Start")

      ' Registers the keys that raise KeyCombinationPressed. Escape, Enter and Ctrl+L have
      ' branches in the handler below.
      Invoke(New MethodInvoker(Sub() SetLoggingMsg()))
      AddKeyCombination(Keys.Escape)
      AddKeyCombination(Keys.Enter)
      AddKeyCombination(Keys.Tab)
      AddKeyCombination(Keys.Control Or Keys.L)

      ' In download-area mode the user name list is always loaded, even when no password is saved.
      If meStartDownloadArea Then meSaveUserName = True

      meSaveUserPw = Glob.Options.UserPw
      meAutoLogin = Glob.Options.AutoLogin
      lblVersion.ForeColor = Color.Blue
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      MsgBox(ex.Message)
      Me.Close()
    End Try

    Try
      Log("InitMessageComp")
      ProxySettings.InitMessageComp()

      Log("Check4Update")
      Check4Update()

      Log("InitOptions")
      ' InitOptions has to run before StartAutoLogin, because auto-login checks the user and
      ' password text that InitOptions fills in.
      InitOptions()

      If Not meAutoLogin Then
        ' check for server down time
        Log("Check4Downtime")
        Check4DownTime()

        ' load logo
        Log("InitLogo")
        InitLogo()

      Else
        ' check for server down time
        Log("Check4Downtime")
        Check4DownTime()

        ' load logo
        Log("InitLogo")
        InitLogo()

        Log("StartAutoLogin")
        StartAutoLogin()
      End If

    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      MsgBox(ex.Message)
      Me.Close()
    End Try

  End Sub


  ''' <summary>
  ''' Despite its name, this only makes sure the temp directory exists; the logging directory set in
  ''' Load is taken from the same TempDirectory type.
  ''' </summary>
  Private Sub DeleteTempPath()

    Dim dir As New INavOptions.TempDirectory()
    dir.CreateDirectory()

  End Sub

  ''' <summary>
  ''' Logo.png next to the executable takes precedence over LogoDefault.png. The image is scaled to
  ''' the picture box's current size, so a 400x200 file shown in a 200x100 box is drawn as a 200x100
  ''' bitmap.
  ''' </summary>
  Private Sub InitLogo()

    Dim logoFn As String = Application.StartupPath & "\" & "Logo.png"
    Dim logoDefaultFn As String = Application.StartupPath & "\" & "LogoDefault.png"
    Dim img As Image = Nothing

    If (IO.File.Exists(logoFn)) Then
      img = Image.FromFile(logoFn)
    ElseIf (IO.File.Exists(logoDefaultFn)) Then
      img = Image.FromFile(logoDefaultFn)
    End If

    If img Is Nothing Then
      MsgBox("no (default) logo found!" & Environment.NewLine & logoFn & Environment.NewLine & logoDefaultFn)
    Else
      Try
        picBxNetLogo.Image = New Bitmap(img, picBxNetLogo.Size.Width, picBxNetLogo.Size.Height)
      Catch ex As Exception
        Common.Diagnostics.ErrorReporting.ReportError(ex)
        MsgBox("unable to show logo: " & ex.Message)
      End Try
    End If

  End Sub

  Private Sub lblInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo.Click
  End Sub

  ''' <summary>
  ''' The server reply comes back in the ByRef errMsg string as XML with one child node per downtime
  ''' window. If ExecuteProcess returns False the label is left as it was; any exception, including
  ''' bad XML, marks it red as a failed connection.
  ''' </summary>
  Private Sub Check4DownTime()

    Try
      Dim errMsg As String = ""
      If VelneZa.SimpleInterface.ExecuteProcess(VelneZa.ServerObject.Type.GetServerDownTimes, "", errMsg) Then

        Dim xmli As New Xml.XmlDocument
        xmli.LoadXml(errMsg)

        If (xmli.DocumentElement.ChildNodes.Count = 0) Then
          lblInfo.Visible = False
          Exit Sub
        End If

        Dim downtimeText As New System.Text.StringBuilder
        For Each node As Xml.XmlNode In xmli.DocumentElement.ChildNodes
          Dim dt As ServerDownTime = ServerDownTime.ServerDownTimeFromXml(node)
          downtimeText.Append(dt.StartTime.ToShortTimeString)
          downtimeText.Append(" - " & dt.EndTime.ToShortTimeString & " ")
          ' A window from 22:00 to 23:00 that has no text and IsUpdate set gives "22:00 - 23:00
          ' Weekly update." Entries follow each other with no separator after the information
          ' text.
          If String.IsNullOrEmpty(dt.Information) And dt.IsUpdate Then
            downtimeText.Append("Weekly update.")
          Else
            downtimeText.Append(dt.Information)
          End If
        Next

        lblInfo.Text = downtimeText.ToString
        lblInfo.ForeColor = Color.DarkBlue

      End If
    Catch ex As Exception
      lblInfo.Text = "Server connection failed"
      lblInfo.ForeColor = Color.Red
    End Try

  End Sub

  ''' <summary>
  ''' Two update paths are tried by file presence: the portable updater executable first, and the
  ''' ClickOnce update only when that updater is absent and INavPortable.exe exists.
  ''' </summary>
  Private Sub Check4Update()

    If IO.File.Exists(Application.StartupPath & "\PortableUpdaterV2.exe") Then
      Dim pVm As New PortableVersionManager
      If pVm.NewVersionAvailable Then
        ' OkOnly is 0, so this style is just YesNo. After Yes, Environment.Exit ends the process
        ' whether or not the updater started.
        If MsgBox("New version available, install now?", MsgBoxStyle.YesNo Or MsgBoxStyle.OkOnly, "update available") = MsgBoxResult.Yes Then
          Try
            Call Shell(Application.StartupPath & "\PortableUpdaterV2.exe", AppWinStyle.NormalFocus)
          Catch ex As Exception
            MsgBox("unable to start PortableUpdaterV2.exe: " & ex.Message)
          End Try
          Environment.Exit(0)
        End If
      End If
    ElseIf IO.File.Exists(Application.StartupPath & "\INavPortable.exe") Then
      Dim cVm As New PortableVersionManager
      If cVm.NewClickOnceVersionAvailable AndAlso MsgBox("Update is available! Do you want to update now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
        cVm.UpdateClickOnceVersion()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Runs from the constructor, before InitializeComponent, so the options file exists under the
  ''' user's roaming application data before any Glob.Options value is read in Load.
  ''' </summary>
  Private Sub InitOptionsDB()
    Try
      Dim optFnStr As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\InventionOffice\"
      If Not IO.Directory.Exists(optFnStr) Then
        IO.Directory.CreateDirectory(optFnStr)
      End If

      optFnStr += "options.db"
      ' The options database is created only when the file is missing, so an existing options file
      ' is never overwritten.
      If Not IO.File.Exists(optFnStr) Then
        INavOptions.ExtendedInterface.Default.InitOptionsDB()
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      MsgBox("InitOptionsDB failed: " & ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The save-password checkbox is set before auto-login, because checking auto-login forces
  ''' save-password on through its CheckedChanged handler, so auto-login saved without a saved
  ''' password still ends with both boxes checked.
  ''' </summary>
  Private Sub InitOptions()

		Dim usrIdx As Integer

		Dim lastusrname As String = ""
		chkBxSvePw.Checked = meSaveUserPw
		chkBxAutoLogin.Checked = meAutoLogin

		If meSaveUserName Or meSaveUserPw Then


			If meSaveUserPw Then
				chkBxAutoLogin.Checked = Glob.Options.AutoLogin
			End If
			GetUsrNmePwList(lastusrname)

			' After the loop usrIdx equals the number of saved users: three entries leave it at 3;
			' an empty table skips the loop and leaves it at 0, so the last user is only selected
			' when the list had entries.
			For usrIdx = 0 To usrPwLs.Count - 1
        cboUserName.Items.Add(usrPwLs.Keys(usrIdx))
      Next


      If lastusrname <> "" And usrIdx > 0 Then
        ' Selecting the item raises SelectedIndexChanged, which puts that user's stored password
        ' into the password box.
        cboUserName.SelectedItem = lastusrname
			End If
			' With no saved list entries, the single stored user name, and the stored password
			' when passwords are saved, are used instead.
			If cboUserName.Items.Count < 1 Then
        cboUserName.Text = Glob.Options.UserName
        If meSaveUserPw Then txtPassword.Text = Glob.Options.UserPassword
      End If
		Else
			txtPassword.Text = ""
			cboUserName.Text = ""
		End If
	End Sub

	''' <summary>
	''' The ByRef argument receives the last user name from the options store; the table maps each
	''' saved user name to its saved password.
	''' </summary>
	Private Sub GetUsrNmePwList(ByRef lastUsr As String)

    usrPwLs = New Hashtable
    usrPwLs = Glob.Options.GetUsrNmePw(lastUsr)

  End Sub

	Private Sub StartAutoLogin()

		If meAutoLogin Then
			' All four conditions must hold, so auto-login needs a user name, a password and both
			' boxes still checked after InitOptions. The form is hidden before the queued login
			' runs.
			If cboUserName.Text <> "" And txtPassword.Text <> "" And chkBxAutoLogin.Checked And chkBxSvePw.Checked Then
        HideMe()
        StartLogin()
      End If
    End If
  End Sub


  ''' <summary>
  ''' Reads the name from UserInfo, not from usrInfo, so meUserInfo must be set before this is
  ''' called.
  ''' </summary>
  Private Sub SaveOptions(ByVal usrInfo As User)

    If chkBxSvePw.Checked Then
      SavePW(usrPwCnfrm)
    Else
      Glob.Options.SetUsrNmePw(UserInfo.Name, "")
    End If

    Glob.Options.UserPw = chkBxSvePw.Checked

    Glob.Options.AutoLogin = chkBxAutoLogin.Checked

  End Sub

  Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
    StartLogin()
  End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		CancelLogin()
	End Sub

  Private Sub FormLogin_KeyCombinataionPressed(ByVal k As System.Windows.Forms.Keys) Handles MyBase.KeyCombinationPressed

    If k = Keys.Escape Then
      CancelLogin()
      Exit Sub
    End If

    If k = Keys.Enter Then
      StartLogin()
      Exit Sub
    End If

    If k = (Keys.L Or Keys.Control) Then
      Glob.Options.LoggingActive = Not Glob.Options.LoggingActive
      Common.Diagnostics.Log.Active = Glob.Options.LoggingActive
      Invoke(New MethodInvoker(Sub() SetLoggingMsg()))
      Exit Sub
    End If

  End Sub

  Private Sub SetLoggingMsg()

    If Common.Diagnostics.Log.Active Then
      lblLoginInfo.Text = "Logging active"
    Else
      lblLoginInfo.Text = ""
    End If

  End Sub

  ''' <summary>
  ''' Sets Cancel before ending, so a hidden form returns Cancel from ShowDialog; in download-area
  ''' mode the process is killed and nothing is returned.
  ''' </summary>
  Private Sub CancelLogin()

    meLoginResult = LoginResult.Cancel
    If meStartDownloadArea Then
      EndProcess()
    Else
      HideMe()
    End If

  End Sub

  ''' <summary>
  ''' Posting to the message queue lets the current handler, such as Load or a key press, finish
  ''' before the login runs on the UI thread.
  ''' </summary>
  Private Sub StartLogin()
    BeginInvoke(New MethodInvoker(Sub() INVOKE_StartLogin()))
  End Sub

  Private Sub INVOKE_StartLogin()

    Try

      LockForm()
      ' Lets the disabled controls and the "Login . . ." text paint before the blocking server
      ' call.
      Application.DoEvents()

      Dim usr As String
      Dim pw As String
      Dim proc As String
      Dim usrInfo As IxsaLix.Types.User

      usr = cboUserName.Text
      pw = txtPassword.Text
      proc = ""
      Log("Vor Login")
      ' The version string loses its dots before parsing, so "2.5.1" is sent as 251.
      Dim v = Integer.Parse(Replace(IxsaLix.ActualVersion.VersionNumber, ".", ""))
      ' The server's XML payload comes back in the ByRef proc string; a user Id greater than zero
      ' is treated as a successful login.
      usrInfo = VelneZa.ServerLogin.GetUserInfo(usr, pw, Me, v, proc)
      Log("Length: " & proc.Length.ToString)

      Log("Nach Login")

      If (usrInfo.Id > 0) Then
        Dim x As Common.Data.XML.Manager = New Common.Data.XML.Manager(proc)
        ' When the reply has no option table, the options are created from the user id alone.
        If (x.SetTable("UserOptionList")) Then
          ServerUserOptions.CreateOptions(usrInfo.Id, x, "UserOptionList")
        Else
          ServerUserOptions.CreateOptions(usrInfo.Id)
        End If

        If (x.SetTable("NetworkOptionList")) Then
          ServerNetworkOptions.CreateOptions(usrInfo.Id, x, "NetworkOptionList")
        Else
          ServerNetworkOptions.CreateOptions(usrInfo.Id)
        End If

        If meStartDownloadArea Then
          InitDownloadArea(usrInfo)
        End If

        Log("ReadXml")
        InitSharedObjects(usrInfo, x)

        VelneZa.SessionExpiredException.SessionExpiredHandler = New SessionExpiredHandler(usrInfo.Name)
        ' error files are sent in login windows, to user has no rights on gta
        Try
          SendErrorFiles(usrInfo.Id, usrInfo.Name)
        Catch ex As Exception
          Common.Diagnostics.ErrorReporting.ReportError(ex, "Error while reporting error")
        End Try

        Dim subDays As Integer
        ' Assigning the Double TotalDays to an Integer rounds it, so a search valid for 10.6 more
        ' days gives 11 and one that ended 25.2 days ago gives -25.
        subDays = usrInfo.SearchValid.Subtract(Now).TotalDays
        If Not usrInfo.SearchActive Then
          ' lock group does not set an expiration date
          ' no dialog if lock group has no expiration because user is assigend to a number of lock groups
          If subDays <= -20 Then
            If usrInfo.SearchValid.Year <> 1970 Then
              Dim dialogBox As New Common.Forms.DialogBox
              dialogBox.OwnerForm = Me
              dialogBox.ShowError("Your search has expired on: " & usrInfo.SearchValid.ToShortDateString, "SIP")
            End If
          Else
            Dim dialogBox As New Common.Forms.DialogBox
            dialogBox.OwnerForm = Me
            dialogBox.ShowOk("Your search has expired on: " & usrInfo.SearchValid.ToShortDateString, "SIP")
          End If
        End If
        ' A search 5.4 days from expiry gives subDays 5 and the message "Your search will expire
        ' in 5 days."
        If usrInfo.SearchActive AndAlso subDays < 14 Then
					Dim dialogBox As New Common.Forms.DialogBox
					dialogBox.OwnerForm = Me
					dialogBox.ShowOk("Your search will expire in " & subDays.ToString & " days.", "SIP")
        End If

        meLoginResult = LoginResult.Success
        usrInfo.License += 1024
        IxsaLix.LicenceInfo.SetLicenses(usrInfo)
        Log("SaveOptions")
        ' Must precede SaveOptions, which reads the user through UserInfo.
        meUserInfo = usrInfo
        SaveOptions(usrInfo)
        If meStartDownloadArea Then
          Log("ShowDownloadArea")
          ShowDownloadArea(usrInfo)

          ' cleanup log file
          Common.Diagnostics.ErrorReporting.DeleteLogFile()
          ' Kill runs only after Startup returns, ending the process without returning to the
          ' caller of ShowDialog.
          EndProcess()

        Else
          HideMe()
        End If
      Else
        meLoginResult = LoginResult.Error
        ' After a failed login with auto-login set, the user fields and downtime label are
        ' reloaded.
        If (AutoLogin) Then
          InitOptions()

          ' check for server down time
          Check4DownTime()

        End If
      End If

      ' Both the normal and the exception path re-enable the controls locked at the start.
      ReleaseForm()

    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
      meLoginResult = LoginResult.Error
      MsgBox(ex.Message)
      ReleaseForm()
    End Try

  End Sub

  ''' <summary>
  ''' The default segment comes from the reply's DefaultSegment table when present, otherwise from
  ''' the user option DefaultPublicSegment when it is positive; if neither applies,
  ''' SegmentModel.DefaultSegment is left unchanged.
  ''' </summary>
  Private Sub InitSharedObjects(ByVal usr As IxsaLix.Types.User, ByVal x As Common.Data.XML.Manager)

    Dim resultString As String
    Shortcuts.ShortcutList.DefaultList.FromXml(VelneZa.ServerUserOptions.UserOptions.ValClob("Shortcuts"))

    If (x.SetTable("DefaultSegment")) Then
      resultString = ""
      VelneZa.SegmentModel.DefaultSegment = GetDefaultSgt(x, resultString)
      VelneZa.SegmentModel.DefaultSegmentResult = resultString
    ElseIf (VelneZa.ServerUserOptions.UserOptions.DefaultPublicSegment > 0) Then
      VelneZa.SegmentModel.DefaultSegment = GetDefaultSgt(usr, VelneZa.ServerUserOptions.UserOptions.DefaultPublicSegment)
    End If

    VelneZa.SipNetworkLogo.Instance.InitFromXml(x)

    VelneZa.History.Manager.InitOnLogin(x)

    VelneZa.InAdditionalField.DefaultList = VelneZa.InAdditionalField.CreateFieldList(x)

  End Sub

  ''' <summary>
  ''' Reads only the first row of the DefaultSegment table. It returns Nothing and leaves resXml
  ''' untouched when the table is missing or empty; a nonzero isMemberBased marks the segment as
  ''' locked.
  ''' </summary>
  Public Shared Function GetDefaultSgt(ByVal x As Common.Data.XML.Manager, ByRef resXml As String) As VelneZa.SegmentModel

    GetDefaultSgt = Nothing

    If (x.SetTable("DefaultSegment")) Then
      If Not x.EOF Then
        Dim locked As Boolean

        locked = x.ValNum("isMemberBased") <> 0

        GetDefaultSgt = New VelneZa.SegmentModel(x.ValNum("id"), 0, 0, 0, locked, False)
        GetDefaultSgt.Name = x.ValStr("txt")
        resXml = x.ValStr("result")
      End If

    End If

  End Function

  ''' <summary>
  ''' Fetches the segment list for the id and returns the entry with that same id, or Nothing when
  ''' the list lacks it.
  ''' </summary>
  Public Shared Function GetDefaultSgt(ByVal usr As IxsaLix.Types.User, ByVal sgtId As Long) As VelneZa.SegmentModel

    Dim sgtModels As Dictionary(Of Long, VelneZa.SegmentModel) = VelneZa.SegmentSelection.GetSegmentList(sgtId, True)

    If sgtModels.ContainsKey(sgtId) Then

      Return sgtModels(sgtId)

    End If

    Return Nothing

  End Function

  Private Sub InitDownloadArea(ByVal usrInfo As IxsaLix.Types.User)

    Glob.StandAloneInav = New DownloadArea.DownloadAreaMngr

  End Sub

  ''' <summary>
  ''' Hides the login form before the download area starts; the manager was created by
  ''' InitDownloadArea earlier in the same login.
  ''' </summary>
  Private Sub ShowDownloadArea(ByVal usrInfo As IxsaLix.Types.User)

    HideMe()
    Glob.StandAloneInav.Startup()

  End Sub

  ''' <summary>
  ''' Both LockForm and ReleaseForm marshal to the UI thread with BeginInvoke when called from
  ''' another thread, so from such a thread the change is queued rather than done at once.
  ''' </summary>
  Private Sub ReleaseForm()

    If InvokeRequired Then
      BeginInvoke(New MethodInvoker(Sub() INVOKE_SetControlsEnabled(True)))
      Exit Sub
    End If

    INVOKE_SetControlsEnabled(True)

  End Sub

  Private Sub LockForm()

    If InvokeRequired Then
      BeginInvoke(New MethodInvoker(Sub() INVOKE_SetControlsEnabled(False)))
      Exit Sub
    End If

    INVOKE_SetControlsEnabled(False)

  End Sub

  Private Sub INVOKE_SetControlsEnabled(ByVal isEnabled As Boolean)

    Dim cls() As Control = {txtPassword, cboUserName, btnLogin, btnCancel, btnConOpt, chkBxAutoLogin, chkBxSvePw}
    Dim ctrl As Control
    For Each ctrl In cls
      ctrl.Enabled = isEnabled
    Next
    If isEnabled Then
      lblLoginInfo.Text = ""
    Else
      lblLoginInfo.Text = "Login . . ."
    End If

  End Sub

  ''' <summary>
  ''' Invoke runs Hide synchronously on the UI thread; hiding the modal form also ends its
  ''' ShowDialog call.
  ''' </summary>
  Private Sub HideMe()
    Invoke(New MethodInvoker(Sub() Hide()))
  End Sub

  ''' <summary>
  ''' Kill terminates the process at once, so no closing events or pending Finally blocks run after
  ''' it.
  ''' </summary>
  Private Sub EndProcess()
    Process.GetCurrentProcess().Kill()
  End Sub

  ''' <summary>
  ''' Selecting the whole stored password means typing replaces it rather than appending.
  ''' </summary>
  Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
    ' select all Text in Passwordfeld
    If txtPassword.TextLength > 0 Then
      txtPassword.SelectionStart = 0
      txtPassword.SelectionLength = txtPassword.TextLength
    End If

  End Sub

  Private Sub txtUserName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    If cboUserName.Text.Length > 0 Then
      cboUserName.SelectionStart = 0
      cboUserName.SelectionLength = cboUserName.Text.Length
    End If
  End Sub

  ''' <summary>
  ''' The proxy dialog is prefilled from the current settings when there are any, and its values are
  ''' saved only when it closes with OK.
  ''' </summary>
  Private Sub btnConOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConOpt.Click

    Try
      Dim ConOptForm As New FormConOptions
      Dim MapConOpt As MessageCompClient.CustomProxyCfg = MessageCompClient.CustomProxyCfg.Default().GetCfg()
      ' befüllen
      If Not MapConOpt Is Nothing Then
        ConOptForm.SetProxyOptions(MapConOpt)
      End If

      If ConOptForm.ShowDialog() = DialogResult.OK Then
        ' holen und in ConnectinOptions speichern
        ProxySettings.SaveProxyOptions(ConOptForm.GetProxyOptions)
      End If
    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex, "Setting proxy in login")
      MsgBox(ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' With confirm True the user is asked first; a No stores an empty password for the user instead
  ''' of the new one.
  ''' </summary>
  Private Sub SavePW(ByVal confirm As Boolean)
    If confirm Then
      Dim DialogBox As New Common.Forms.DialogBox
      DialogBox.ShowYesNo("Do you really want to save your passwort?")
      If DialogBox.ClickedButton Is DialogBox.Buttons.Yes Then
        Glob.Options.SetUsrNmePw(UserInfo.Name, UserInfo.PW)
      Else
        Glob.Options.SetUsrNmePw(UserInfo.Name, "")
      End If
    Else
      Glob.Options.SetUsrNmePw(UserInfo.Name, UserInfo.PW)
    End If
  End Sub

  ''' <summary>
  ''' The options file, the window position manager and the localisation database are all set up
  ''' before InitializeComponent creates the controls.
  ''' </summary>
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitOptionsDB()
    INavOptions.WindowPositionManager.Create()
    LngSelect.LocalisationDb.Load(System.AppDomain.CurrentDomain.BaseDirectory & "\Lng.db")
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    lblVersion.Text = IxsaLix.ActualVersion.VersionNumber

  End Sub

  ''' <summary>
  ''' Opens the change log with the program associated with .txt files, and only when the file
  ''' exists.
  ''' </summary>
  Private Sub lblVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblVersion.Click

    Dim fn As String

    Try
      fn = Application.StartupPath & "\" & "ChangeLog.txt"
      If System.IO.File.Exists(fn) Then
        Process.Start(fn)
      End If

    Catch ex As Exception
      Common.Diagnostics.ErrorReporting.ReportError(ex)
    End Try

  End Sub

  Private Sub cboUserName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUserName.SelectedIndexChanged
    ' User ausgewählt -> Pw setzen

    If Not usrPwLs Is Nothing Then
      ' Only a non-empty stored password replaces the box. Setting the text raises TextChanged,
      ' which sets usrPwCnfrm True, so the following line has to reset it afterwards to mark the
      ' password as unchanged by the user.
      If usrPwLs.Item(cboUserName.Text).ToString.Trim <> "" Then
        txtPassword.Text = CStr(usrPwLs.Item(cboUserName.Text))
        usrPwCnfrm = False
      End If
    End If

  End Sub

  ''' <summary>
  ''' Together with the handler below, this keeps auto-login checked only while save-password is
  ''' checked; each counter-change stops after one step because the other handler's condition is
  ''' then false.
  ''' </summary>
  Private Sub chkBxAutoLogin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBxAutoLogin.CheckedChanged
    ' mit AutoLogin den Pw sichern als Voraussetzung
    If chkBxAutoLogin.Checked And Not chkBxSvePw.Checked Then chkBxSvePw.Checked = True
  End Sub

  Private Sub chkBxSvePw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBxSvePw.CheckedChanged
    ' wenn kein Pw sichern, aber AutoLogin, dann AutoLogin zurücknehmen
    If Not chkBxSvePw.Checked And chkBxAutoLogin.Checked Then
      chkBxAutoLogin.Checked = False
    End If
  End Sub

  ''' <summary>
  ''' Fires on assignments from code too, such as in InitOptions, not only on typing.
  ''' </summary>
  Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
    ' wenn PW geändert -> Flag setzen (PW anzeigen als Index 0)
    usrPwCnfrm = True
  End Sub

  Private Sub Log(ByVal msg As String)

    Common.Diagnostics.Log.Write("SipServerLogin - " & msg)

  End Sub

  ''' <summary>
  ''' Looks for error*.log files in the user's application data folder and only prompts when more
  ''' than one is found; with zero or one nothing happens. Files that IsLogFile recognises are
  ''' skipped in both branches.
  ''' </summary>
  Private Sub SendErrorFiles(ByVal userid As Long, ByVal username As String)

    Dim files() As String = System.IO.Directory.GetFiles(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "error*.log")

    If files.Count > 1 Then

      Dim result As MsgBoxResult = MsgBox("Submit error report of last crash?", MsgBoxStyle.YesNo, "Report crash to SIP")
      If result = MsgBoxResult.Yes Then
        Dim er As New VelneZa.ErrorReport
        For Each fn As String In files
          If Common.Diagnostics.ErrorReporting.IsLogFile(fn) Then
            Continue For
          End If
          Try
            er.SubmitErrorReport(userid, username, System.IO.File.ReadAllText(fn))
            ' A file is deleted only after it was submitted; if the submission throws, it stays
            ' for the next login.
            System.IO.File.Delete(fn)
          Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(fn & " could not be sent: " & ex.Message, MsgBoxStyle.Critical, "Report crash to SIP")
          End Try
        Next
      Else
        For Each fn As String In files
          If Common.Diagnostics.ErrorReporting.IsLogFile(fn) Then
            Continue For
          End If

          Try
            ' Renaming "error_1.log" to "error_1.oldlog" takes it out of the error*.log search, so
            ' it is not offered again.
            System.IO.File.Move(fn, fn.Replace(".log", ".oldlog"))
          Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
          End Try
        Next
      End If


    End If

  End Sub


End Class
