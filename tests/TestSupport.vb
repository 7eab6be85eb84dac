Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' The tests share the program's globals (modGlobal) and one stand-in, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers shared by the job tests: the stand-in's address and logins (set by .ci/run), a UI thread
''' whose timer answers the dialogs as a user would, the forms' private handlers, the login as a
''' new user makes it behind the licence check, and a text search with the dialogs it brings up.
''' </summary>
Public Module TestSupport

    Public ReadOnly Server As String = Environment.GetEnvironmentVariable("SQLLOCATOR_SERVER")
    Public ReadOnly Login As String = Environment.GetEnvironmentVariable("SQLLOCATOR_LOGIN")
    Public ReadOnly Password As String = Environment.GetEnvironmentVariable("SQLLOCATOR_PASSWORD")
    Public ReadOnly Login2 As String = Environment.GetEnvironmentVariable("SQLLOCATOR_LOGIN2")
    Public ReadOnly Password2 As String = Environment.GetEnvironmentVariable("SQLLOCATOR_PASSWORD2")

    ''' <summary>
    ''' Runs the action on a new STA thread. Each modal form (dialog or message box) of that thread
    ''' that shows meanwhile is offered once to answer, which returns True when it has dealt with
    ''' it; otherwise its "Yes", else "OK", else its AcceptButton is clicked. Returns the answered
    ''' forms' titles.
    ''' My.Forms' default instances belong to the thread, so the action reads the forms it checks.
    ''' </summary>
    Public Function OnUi(ByVal action As Action, Optional ByVal answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim titles As New List(Of String)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(
            Sub()
                Dim answered As New HashSet(Of Form)
                Dim tick As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler tick.Tick,
                    Sub()
                        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                            If frm.InvokeRequired OrElse Not frm.Visible OrElse Not frm.Modal OrElse Not answered.Add(frm) Then Continue For
                            titles.Add(frm.Text)
                            If answer Is Nothing OrElse Not answer(frm) Then
                                Dim btn As Button = If(FindButton(frm, "Yes"), If(FindButton(frm, "OK"), TryCast(frm.AcceptButton, Button)))
                                Click(btn)
                            End If
                        Next
                    End Sub
                tick.Start()
                Try
                    action()
                Catch ex As Exception
                    failure = ex
                End Try
                tick.Dispose()
            End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not ui.Join(TimeSpan.FromSeconds(180)) Then
            ui.Abort()
            Assert.True(False, "the UI thread did not finish: " & String.Join(" / ", titles))
        End If
        If failure IsNot Nothing Then Throw New Exception("failed on the UI thread", failure)
        Return titles
    End Function

    ''' <summary>The button of the form with that text (ignoring the access key's &amp;), or Nothing.</summary>
    Public Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each ctl As Control In parent.Controls
            If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = text Then Return CType(ctl, Button)
            Dim found As Button = FindButton(ctl, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks the button once the timer's tick is over (the timer does not tick again while a tick
    ''' runs, so a click that opens a message box must not run inside it).
    ''' </summary>
    Public Sub Click(ByVal btn As Button)
        btn.BeginInvoke(New Action(AddressOf btn.PerformClick))
    End Sub

    ''' <summary>Runs the action on the UI thread a moment later (after a dialog just answered has closed).</summary>
    Public Sub Later(ByVal action As Action)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               t.Dispose()
                               action()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Calls a form's (private) event handler as its control would.</summary>
    Public Sub CallHandler(ByVal frm As Form, ByVal name As String)
        frm.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
            .Invoke(frm, New Object() {frm, EventArgs.Empty})
    End Sub

    ''' <summary>Lets the UI thread work until the condition holds (or the seconds are up).</summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' The globals as frmMain_Load leaves them after the licence check for a new user: the settings
    ''' read, no repository chosen yet, not connected.
    ''' </summary>
    Public Sub StartAsNewUser()
        gCloseAllConnections()
        gReadSettingsFromRegistry()
        gstrRepositoryDatabaseName = ""
        gboolConnectedToServer = False
        gboolConnectedToRepositoryDatabase = False
        gboolSuppressViewTip = False
    End Sub

    ''' <summary>
    ''' Answers frmServerLogin as a user would: the stand-in's address (or strServer), SQL Server Authentication,
    ''' the login and the password, then Connect. False for any other form.
    ''' </summary>
    Public Function FillLogin(ByVal frm As Form, Optional ByVal strPassword As String = Nothing, Optional ByVal strServer As String = Nothing, Optional ByVal strLogin As String = Nothing) As Boolean
        Dim login As frmServerLogin = TryCast(frm, frmServerLogin)
        If login Is Nothing Then Return False
        login.cmbServers.Text = If(strServer, Server)
        login.cmbAuthentication.Text = "SQL Server Authentication"
        login.txtUsername.Text = If(strLogin, TestSupport.Login)
        login.txtPassword.Text = If(strPassword, Password)
        Click(login.btnOK)
        Return True
    End Function

    ''' <summary>
    ''' File > Connect to SQL Server as a new user: logs in, and cancels the repository dialog that
    ''' follows. Returns the titles of the dialogs answered.
    ''' </summary>
    Public Function LogInAsNewUser(Optional ByVal strLogin As String = Nothing, Optional ByVal strPassword As String = Nothing) As List(Of String)
        StartAsNewUser()
        Return OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectSQL_Click"),
                    Function(frm)
                        If TypeOf frm Is frmSetupRepositoryDb Then
                            Click(CType(frm, frmSetupRepositoryDb).Cancel_Button)
                            Return True
                        End If
                        Return FillLogin(frm, strPassword, Nothing, strLogin)
                    End Function)
    End Function

    ''' <summary>
    ''' Logs in as a new user, then File > Connect to Repository Database: the named database (made
    ''' empty first if missing) becomes the repository, set up on first use.
    ''' </summary>
    Public Sub UseRepository(ByVal strDatabase As String, Optional ByVal strLogin As String = Nothing, Optional ByVal strPassword As String = Nothing)
        Sql("IF DB_ID(N'" & strDatabase & "') IS NULL CREATE DATABASE [" & strDatabase & "]")
        LogInAsNewUser(strLogin, strPassword)
        OnUi(Sub() CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuConnectRepository_Click"),
             Function(frm)
                 Dim setup As frmSetupRepositoryDb = TryCast(frm, frmSetupRepositoryDb)
                 If setup Is Nothing Then Return False
                 setup.optChangeDB.Checked = True
                 setup.cmbChooseDb.SelectedItem = strDatabase
                 Click(setup.OK_Button)
                 Return True
             End Function)
        Assert.True(gboolConnectedToRepositoryDatabase AndAlso gstrRepositoryDatabaseName = strDatabase, strDatabase)
    End Sub

    ''' <summary>
    ''' Answers Mono's Save As or Open file dialog as a user would: the path typed as the file name, then
    ''' Save or Open. False for any other form.
    ''' </summary>
    Public Function FillFileDialog(ByVal frm As Form, ByVal strPath As String) As Boolean
        If frm.GetType().Name <> "DialogForm" Then Return False
        frm.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = strPath
        Click(frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open"))
        Return True
    End Function

    ''' <summary>Answers frmSelectDatabases as a user would: the named databases added, then OK. False for any other form.</summary>
    Public Function ChooseDatabases(ByVal frm As Form, ByVal ParamArray strNames() As String) As Boolean
        Dim dbs As frmSelectDatabases = TryCast(frm, frmSelectDatabases)
        If dbs Is Nothing Then Return False
        dbs.lstAvailable.ClearSelected()
        For Each strName As String In strNames
            dbs.lstAvailable.SetSelected(dbs.lstAvailable.Items.IndexOf(strName), True)
        Next
        Click(dbs.btnAddSingle)
        Click(dbs.OK_Button)
        Return True
    End Function

    ''' <summary>
    ''' File > New Search on the UI thread as a user makes it: the databases (frmSelectDatabases), the
    ''' name when given, the exact wording strText, case-insensitive, then Search; the definition closes after the run.
    ''' </summary>
    Public Sub SearchText(ByVal strText As String, Optional ByVal strName As String = Nothing)
        CallHandler(SQLLocator.My.MyProject.Forms.frmMain, "mnuNewSearch_Click")
        Dim def As FrmSearchDefinition = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
        CallHandler(def, "btnEditDatabases_Click")
        If strName IsNot Nothing Then def.txtSearchName.Text = strName
        def.rdoSearchText.Checked = True
        def.cboWordSearch.SelectedIndex = 0
        def.txtText.Text = strText
        def.chkCaseInsensitive.Checked = True
        CallHandler(def, "btnSearch_Click")
        def.Close()
    End Sub

    ''' <summary>Waits until the search summary is done, then Get Row Counts, and waits until the counts are in.</summary>
    Public Sub CountRows(ByVal summary As frmSearchSummary)
        PumpUntil(Function() summary.lblStatus.Text = "Status: Done." AndAlso Not summary.Timer4.Enabled)
        CallHandler(summary, "btnGetRowCounts_Click")
        PumpUntil(Function() Not (summary.Timer5.Enabled Or summary.Timer6.Enabled Or summary.TimerTrackCounts.Enabled))
    End Sub

    ''' <summary>
    ''' Answers a search and its Get Data as a user would: strDatabase in frmSelectDatabases; once
    ''' frmSearchSummary is done, onSummary (when given), then Get Data unless boolGetData is False;
    ''' frmSelectTablesForData shows the data (TOP intTop when given); once frmShowMatchingRecords shows
    ''' its rows, onData (when given). Each form then closes. False for any other form.
    ''' </summary>
    Public Function AnswerSearch(ByVal frm As Form, ByVal strDatabase As String, Optional ByVal onSummary As Action(Of frmSearchSummary) = Nothing,
                                 Optional ByVal onData As Action(Of frmShowMatchingRecords) = Nothing, Optional ByVal boolGetData As Boolean = True,
                                 Optional ByVal intTop As Integer = 0) As Boolean
        If ChooseDatabases(frm, strDatabase) Then Return True
        Dim summary As frmSearchSummary = TryCast(frm, frmSearchSummary)
        If summary IsNot Nothing Then
            Later(Sub()
                      PumpUntil(Function() summary.lblStatus.Text = "Status: Done." AndAlso Not summary.Timer4.Enabled)
                      If onSummary IsNot Nothing Then onSummary(summary)
                      If boolGetData Then CallHandler(summary, "btnGetData_Click")
                      summary.Close()
                  End Sub)
            Return True
        End If
        Dim pick As frmSelectTablesForData = TryCast(frm, frmSelectTablesForData)
        If pick IsNot Nothing Then
            Later(Sub()
                      If intTop > 0 Then
                          pick.numTOP.Value = intTop
                          CallHandler(pick, "numTOP_LostFocus")
                      End If
                      CallHandler(pick, "ShowData_Click")
                      pick.Close()
                  End Sub)
            Return True
        End If
        Dim smr As frmShowMatchingRecords = TryCast(frm, frmShowMatchingRecords)
        If smr Is Nothing Then Return False
        Later(Sub()
                  ' Its buttons and check boxes are enabled together once the rows are in.
                  PumpUntil(Function() smr.btnZoomIn.Enabled AndAlso Not smr.TimerTrackData.Enabled)
                  If onData IsNot Nothing Then onData(smr)
                  smr.Close()
              End Sub)
        Return True
    End Function

    ''' <summary>
    ''' Answers the dialogs of frmShowMatchingRecords' scripts as a user would: frmSetReplaceWith gets
    ''' strNewValue (outside archive mode), then OK; once frmScripted is done, onScript, then Close.
    ''' False for any other form.
    ''' </summary>
    Public Function AnswerScripts(ByVal frm As Form, ByVal onScript As Action(Of frmScripted), Optional ByVal strNewValue As String = "Smyth") As Boolean
        Dim replace As frmSetReplaceWith = TryCast(frm, frmSetReplaceWith)
        If replace IsNot Nothing Then
            Later(Sub()
                      If Not gboolInArchiveMode Then replace.txtReplaceText.Text = strNewValue
                      CallHandler(replace, "OK_Button_Click")
                  End Sub)
            Return True
        End If
        Dim scripted As frmScripted = TryCast(frm, frmScripted)
        If scripted Is Nothing Then Return False
        Later(Sub()
                  PumpUntil(Function() scripted.ToolStripStatus.Text = "Status: Done." AndAlso Not scripted.Timer3.Enabled)
                  onScript(scripted)
                  CallHandler(scripted, "btnClose_Click")
              End Sub)
        Return True
    End Function

    ''' <summary>Runs SQL on the stand-in's (or strServer's) master database outside the program (set-up and checks).</summary>
    Public Function Sql(ByVal strQuery As String, Optional ByVal strServer As String = Nothing) As Object
        Using conn As New SqlConnection("Server=" & If(strServer, Server) & ";Initial Catalog=master;User ID=" & Login & ";Password=" & Password & ";Pooling=False")
            conn.Open()
            Using cmd As New SqlCommand(strQuery, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

End Module
