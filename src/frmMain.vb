' Main window of a SQL Server search tool: on load it reads saved settings, enforces the licence
' rules of the installed edition, gets a server connection through a login dialog and prepares the
' repository database, then enables menus to match. Every menu handler that opens a working window
' first re-checks the server connection and, where needed, the repository connection, and
' refreshes the status strip afterwards. State is shared through global variables (connection
' flags, repository name, licence and trial values), which the helper windows and the g-prefixed
' routines also read and write. The server check must come before the repository check, and
' ShowLoginForm runs the repository check itself after a successful login.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Deployment.Application

''' <summary>
''' Visual Basic names are not case-sensitive, so spellings such as GSTRLICENSEKEY, gSTRLicenseKey
''' and gstrLicenseKey in this class all refer to the same global variable; the same holds for the
''' trial and repository globals.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' The settings are saved before the connections close. Application.Exit also ends the program
    ''' while other windows are still open; it is not called again when it is what closes the form.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        gWriteSettingsToRegistry()
        gCloseAllConnections()
        If e.CloseReason <> CloseReason.ApplicationExitCall Then Application.Exit()
    End Sub


    ''' <summary>
    ''' Startup order matters: settings are read first, so the edition, trial values and repository
    ''' name are known before the licence checks and the connection steps use them. Any exit path
    ''' calls Application.Exit and leaves the handler at once, so the later steps never run for an
    ''' expired or unlicensed copy.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim boolRepositoryCreated As Boolean = False
        Dim intTrialMonth As Integer
        Dim intTrialYear As Integer
        Dim intTrialExpireMonth As Integer
        Dim intTrialExpireYear As Integer
        Dim i As Integer

        Try

            ' Adds one leading line break to the notice text. This runs once per form instance
            ' because Load fires once.
            txtNotConnectedToServer.Text = vbCrLf & txtNotConnectedToServer.Text
            Me.WindowState = FormWindowState.Normal
            gReadSettingsFromRegistry()

            If GSTRAPPLICATIONEDITION = "Trial" Then

                ' The trial values are seeded and gCallHome runs only while the stored call-home
                ' count is below 3. After that, only the values already saved in the settings are
                ' used.
                If gintTrialCalledHome < 3 Then

                    If GSTRTRIALMONTH = "" Then
                        GSTRTRIALMONTH = CStr(DatePart(DateInterval.Month, Now) * 7 + 5)
                    End If
                    ' The trial start year is stored as year*6-5, so 2011 becomes 12061. It is
                    ' read back with (value+5)/6.
                    If GSTRTRIALYEAR = "" Then
                        GSTRTRIALYEAR = CStr(DatePart(DateInterval.Year, Now) * 6 - 5)
                    End If

                    gCallHome()

                End If

                ' Either value can still be empty here when the call-home block was skipped and
                ' nothing was saved before. That case is handled the same way as an expired trial.
                If GSTRTRIALMONTH = "" Or gstrTrialYear = "" Then
                    lblTrial.Text = ""
                    MsgBox("Your trial period expired.  Please visit WWW.vendor.example to purchase or contact us at info@vendor.example.", MsgBoxStyle.Information, "Trial Expired")
                    Application.Exit()
                    Exit Sub
                End If

                ' Produces an expiry four months after the start month, on the first of that
                ' month. A start month of 10 (stored 75) gives 10-12+4 = 2, with the year raised
                ' by one. A start month of 3 (stored 26) gives 7 in the same year.
                If ((CInt(gstrTrialMonth) - 5) / 7) >= 9 And ((CInt(gstrTrialMonth) - 5) / 7) <= 12 Then
                    intTrialExpireMonth = CInt((((CInt(gstrTrialMonth) - 5) / 7) - 12) + 4)
                    intTrialExpireYear = CInt(((CLng(gstrTrialYear) + 5) / 6) + 1)
                Else
                    intTrialExpireMonth = CInt(((CInt(gstrTrialMonth) - 5) / 7) + 4)
                    intTrialExpireYear = CInt(((CLng(gstrTrialYear) + 5) / 6))
                End If

                ' An expiry month outside 1-12 or a year outside 2010-2012 is treated as an
                ' expired trial. This also covers stored values that were changed by hand.
                ' Otherwise the expiry date is appended to the trial label.
                If intTrialExpireMonth >= 1 And intTrialExpireMonth <= 12 And _
                      (intTrialExpireYear >= 2010 And intTrialExpireYear <= 2012) Then
                    lblTrial.Text = lblTrial.Text & " " & MonthName(intTrialExpireMonth) & _
                        " 1 " & CStr(intTrialExpireYear)
                Else
                    lblTrial.Text = ""
                    MsgBox("Your trial period expired.  Please visit WWW.vendor.example to purchase or contact us at info@vendor.example.", MsgBoxStyle.Information, "Trial Expired")
                    Application.Exit()
                    Exit Sub
                End If

                ' The trial has expired once the current month reaches the expiry month in the
                ' expiry year, or once any later year has begun. With an expiry of July 2011, any
                ' day in July 2011 or after counts as expired.
                If (Month(Now) >= intTrialExpireMonth And Year(Now) = intTrialExpireYear) Or _
                    (Year(Now) > intTrialExpireYear) Then
                    MsgBox("Your trial period has expired.  Please visit WWW.vendor.example to purchase or contact us at info@vendor.example.", MsgBoxStyle.Information, "Trial Expired")
                    Application.Exit()
                    Exit Sub
                End If


            End If

            lblEnterprisePromo.Visible = False
            lblOneYearEnterprise.Visible = False
            ' Enterprise edition gets one retry. IsLicenseKeyValid itself prompts when the stored
            ' key is empty. If that fails, the user is prompted again with the current key
            ' pre-filled. If the second check also fails, the program waits five seconds with a
            ' wait cursor and then exits.
            If GSTRAPPLICATIONEDITION = "Enterprise" Then
                If Not (IsLicenseKeyValid()) Then
                    gSTRLicenseKey = InputBox("Please enter the product license key.", "Enter Product License Key", gstrLicenseKey)
                    If Not (IsLicenseKeyValid()) Then
                        Me.Cursor = Cursors.WaitCursor
                        System.Threading.Thread.Sleep(5000)
                        Me.Cursor = Cursors.Default
                        Application.Exit()
                        Exit Sub
                    End If
                End If
                ' Calls home only while the enterprise call-home count is below 3.
                ' IsLicenseKeyValid resets this count to 0 when it sets or extends an annual
                ' subscription, so those cases call home again.
                If gintEnterpriseCalledHome < 3 Then
                    gCallHome()
                End If
            End If

            If GSTRAPPLICATIONEDITION = "Free Enterprise" Then
                If gintEnterpriseCalledHome < 3 Then
                    ' Free Enterprise asks for an email address only while the call-home count is
                    ' below 3. An empty or cancelled answer is still passed to gCallHome.
                    GSTREMAILADDRESS = InputBox("Please enter your email address so we can notify you of product updates." _
                                            & vbCrLf & vbCrLf & "Your privacy is important and we will not share your email with others without your consent.", _
                                            "Email Address", "")

                    GSTREMAILADDRESS = Strings.Left(LTrim(RTrim(Replace(GSTREMAILADDRESS, " ", ""))), 150)
                    GSTREMAILADDRESS = Replace(Replace(GSTREMAILADDRESS, "&", ""), "?", "")

                    gCallHome()
                End If

            End If

            ' Get access to server
            If Not gboolConnectedToServer Then
                ShowLoginForm()
            End If
            If gboolConnectedToServer Then
                ' A tempdb repository has its tables created and filled on every start, because
                ' SQL Server clears tempdb when the service restarts.
                If GSTRREPOSITORYDATABASENAME = "tempdb" Then
                    boolRepositoryCreated = gCreateRepositoryTables()
                    boolRepositoryCreated = gPrepopulateRepositoryTables()

                ElseIf Not GSTRREPOSITORYDATABASENAME = "" And Not gSTR_DB_DatabaseID(0) = "" And _
                        gSTRCREATEDATABASEOK = "0" Then

                    For i = 0 To UBound(gSTR_DB_DatabaseID)
                        If GSTRREPOSITORYDATABASENAME = gSTR_DB_DatabaseName(i) Then
                            If gSTR_DB_AlterAnySchemas(i) = "0" Or gSTR_DB_Repository(i) = "0" Or _
                                    gSTR_DB_HasAccess(i) = "0" Or gSTR_DB_CreateTables(i) = "0" Then
                                gboolConnectedToRepositoryDatabase = False
                            End If
                        End If
                    Next
                End If

                ' The repository connection is tested whenever a name is set.
                ' EnableMenuItemsBasedOnRepository then clears and saves an empty name if the
                ' repository ended up not connected.
                If Not GSTRREPOSITORYDATABASENAME = "" Then
                    gTestRepositoryDatabaseConnection(True)
                End If
                EnableMenuItemsBasedOnRepository()
            End If

            If gboolConnectedToServer Then
                gRefreshStatusStrip()
            End If

            mnuDisplayGettingStarted.Checked = gboolShowGettingStarted
            panGettingStarted.Visible = gboolShowGettingStarted

            ' The Getting Started panel stays hidden while the not-connected notice is shown, even
            ' when the user's preference is to show it.
            If txtNotConnectedToServer.Visible = True Then
                panGettingStarted.Visible = False
            End If

            If GSTRAPPLICATIONEDITION = "Trial" Then
                lblTrial.Visible = True
            Else
                lblTrial.Visible = False
            End If

            ResizeControls()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether the licence key is valid by trying each key kind in a fixed order. It may
    ''' show dialogs, update the stored key, the annual-subscription globals and the expiry labels,
    ''' and save settings. Returns False for an empty key, a key that has expired, a key that
    ''' matches nothing, a blocked key, or any exception.
    ''' </summary>
    Private Function IsLicenseKeyValid() As Boolean
        Dim dtPromoExpirationDate As DateTime
        Dim isValidLicenseKey As Boolean
        Dim intAnnualSubscriptionExpirationMonth As Integer
        Dim intAnnualSubscriptionExpirationYear As Integer

        Const TESTING_KEY_2010 As String = "demo"
        Const BETA_KEY_2011 As String = "beta"
        Const PROMO_KEY_PREFIX As String = "PROMO"
        Const GIFT_KEY_PREFIX As String = "GIFT"

        isValidLicenseKey = False
        Try
            Dim strLicenseKey As String
            strLicenseKey = GSTRLICENSEKEY
            ' Prompts only when no key is stored. A cancelled prompt returns an empty string,
            ' which falls into the invalid-key message below.
            If strLicenseKey = "" Then
                strLicenseKey = InputBox("Please enter the product license key.", "Product License Key", strLicenseKey)
            End If
            If strLicenseKey = "" Then
                MsgBox("The product license key '" & strLicenseKey & "' is invalid.  Please try again or contact product support at support@vendor.example for assistance.", MsgBoxStyle.Information, "Invalid License Key")
            ElseIf strLicenseKey = TESTING_KEY_2010 Then
                If Year(Now) = 2010 Then
                    isValidLicenseKey = True
                    gSTRLicenseKey = ""
                Else
                    MsgBox("Your temporary access has expired", MsgBoxStyle.Information, "Expired Access")
                End If
            ElseIf strLicenseKey = BETA_KEY_2011 Then
                If Year(Now) = 2011 Then
                    isValidLicenseKey = True
                    gSTRLicenseKey = ""
                Else
                    MsgBox("Your temporary access has expired", MsgBoxStyle.Information, "Expired Access")
                End If
            ElseIf InStr(UCase(strLicenseKey), PROMO_KEY_PREFIX, CompareMethod.Text) > 0 Then
                ' Expires June 30, 2011
                dtPromoExpirationDate = #6/30/2011#
                ' A date literal means midnight at the start of that day. The key is accepted
                ' while Now is at or before that moment, and the promo label shows the date.
                If Now() <= dtPromoExpirationDate Then
                    isValidLicenseKey = True
                    gSTRLicenseKey = strLicenseKey
                    lblEnterprisePromo.Text = lblEnterprisePromo.Text & " " & dtPromoExpirationDate.ToString("d")
                    lblEnterprisePromo.Top = txtNotConnectedToServer.Top + 5
                    lblEnterprisePromo.Left = Me.Width - 20 - lblEnterprisePromo.Width
                    lblEnterprisePromo.Visible = True
                Else
                    MsgBox("Your temporary access has expired", MsgBoxStyle.Information, "Expired Access")
                End If
            ElseIf InStr(UCase(strLicenseKey), GIFT_KEY_PREFIX, CompareMethod.Text) > 0 Then
                ' Expires December 31, 2011
                dtPromoExpirationDate = #12/31/2011#
                If Now() <= dtPromoExpirationDate Then
                    isValidLicenseKey = True
                    gSTRLicenseKey = strLicenseKey
                    lblEnterprisePromo.Text = lblEnterprisePromo.Text & " " & dtPromoExpirationDate.ToString("d")
                    lblEnterprisePromo.Top = txtNotConnectedToServer.Top + 5
                    lblEnterprisePromo.Left = Me.Width - 20 - lblEnterprisePromo.Width
                    lblEnterprisePromo.Visible = True
                Else
                    MsgBox("Your temporary access has expired.", MsgBoxStyle.Information, "Expired Access")
                End If
            ElseIf gintAnnualSubscriptionIteration <= 1 And gValidateOneYearLicenseKeyIteration1(strLicenseKey) >= 11 Then
                ' With no stored expiry, the expiry is set to the next month, one year ahead,
                ' using the same month*7+5 and year*6-5 storage. In December the month is stored
                ' as the plain value 12, which reads back as (12-5)/7 = 1, so the expiry is
                ' January of the current year plus two.
                If gstrAnnualSubscriptionExpirationMonth = "" Or gstrAnnualSubscriptionExpirationYear = "" Then
                    If DatePart(DateInterval.Month, Now) >= 12 Then
                        gstrAnnualSubscriptionExpirationMonth = CStr(12)
                        gstrAnnualSubscriptionExpirationYear = CStr((DatePart(DateInterval.Year, Now) + 2) * 6 - 5)
                    Else
                        gstrAnnualSubscriptionExpirationMonth = CStr((DatePart(DateInterval.Month, Now) + 1) * 7 + 5)
                        gstrAnnualSubscriptionExpirationYear = CStr((DatePart(DateInterval.Year, Now) + 1) * 6 - 5)
                    End If
                    gintEnterpriseCalledHome = 0
                Else
                    ' When an expiry is already stored, it is extended by one year only the first
                    ' time this iteration applies. For example, stored year 12067 (2012) becomes
                    ' (2012+1)*6-5 = 12073 (2013).
                    If gintAnnualSubscriptionIteration < 1 Then
                        gstrAnnualSubscriptionExpirationYear = CStr(((CLng(gstrAnnualSubscriptionExpirationYear) + 5) / 6 + 1) * 6 - 5)
                        gintEnterpriseCalledHome = 0
                    End If
                End If
                intAnnualSubscriptionExpirationMonth = CInt(((CInt(gstrAnnualSubscriptionExpirationMonth) - 5) / 7))
                intAnnualSubscriptionExpirationYear = CInt(((CLng(gstrAnnualSubscriptionExpirationYear) + 5) / 6))
                ' Uses the same expiry test as the trial. On expiry the stored key is cleared, the
                ' call-home count is reset and the settings are saved right away. The label still
                ' shows the expiry month and year either way.
                If (Month(Now) >= intAnnualSubscriptionExpirationMonth And Year(Now) = intAnnualSubscriptionExpirationYear) Or _
                    (Year(Now) > intAnnualSubscriptionExpirationYear) Then
                    MsgBox("Your annual subscription has expired.  To renew please go to www.vendor.example or contact us at support@vendor.example for assistance.", MsgBoxStyle.Information, "Access Expired")
                    gSTRLicenseKey = ""
                    gintEnterpriseCalledHome = 0
                    gWriteSettingsToRegistry()
                Else
                    isValidLicenseKey = True
                    gSTRLicenseKey = strLicenseKey
                End If
                lblOneYearEnterprise.Text = lblOneYearEnterprise.Text & " " & MonthName(intAnnualSubscriptionExpirationMonth) & " " & CStr(intAnnualSubscriptionExpirationYear)
                lblOneYearEnterprise.Top = txtNotConnectedToServer.Top + 5
                lblOneYearEnterprise.Left = Me.Width - 20 - lblOneYearEnterprise.Width
                lblOneYearEnterprise.Visible = True
                ' Recorded whether or not the subscription has expired. The first annual branch
                ' then stays open only while the count is at most 1, and the one-year extension is
                ' not repeated for iteration 1.
                gintAnnualSubscriptionIteration = 1
            ElseIf gintAnnualSubscriptionIteration <= 2 And gValidateOneYearLicenseKeyIteration2(strLicenseKey) >= 11 Then
                If gstrAnnualSubscriptionExpirationMonth = "" Or gstrAnnualSubscriptionExpirationYear = "" Then
                    If DatePart(DateInterval.Month, Now) >= 12 Then
                        gstrAnnualSubscriptionExpirationMonth = CStr(12)
                        gstrAnnualSubscriptionExpirationYear = CStr((DatePart(DateInterval.Year, Now) + 2) * 6 - 5)
                    Else
                        gstrAnnualSubscriptionExpirationMonth = CStr((DatePart(DateInterval.Month, Now) + 1) * 7 + 5)
                        gstrAnnualSubscriptionExpirationYear = CStr((DatePart(DateInterval.Year, Now) + 1) * 6 - 5)
                    End If
                    gintEnterpriseCalledHome = 0
                Else
                    If gintAnnualSubscriptionIteration < 2 Then
                        gstrAnnualSubscriptionExpirationYear = CStr(((CLng(gstrAnnualSubscriptionExpirationYear) + 5) / 6 + 1) * 6 - 5)
                        gintEnterpriseCalledHome = 0
                    End If
                End If
                intAnnualSubscriptionExpirationMonth = CInt(((CInt(gstrAnnualSubscriptionExpirationMonth) - 5) / 7))
                intAnnualSubscriptionExpirationYear = CInt(((CLng(gstrAnnualSubscriptionExpirationYear) + 5) / 6))
                If (Month(Now) >= intAnnualSubscriptionExpirationMonth And Year(Now) = intAnnualSubscriptionExpirationYear) Or _
                    (Year(Now) > intAnnualSubscriptionExpirationYear) Then
                    MsgBox("Your annual subscription has expired.  To renew please go to www.vendor.example or contact us at support@vendor.example for assistance.", MsgBoxStyle.Information, "Access Expired")
                    gSTRLicenseKey = ""
                    gintEnterpriseCalledHome = 0
                    gWriteSettingsToRegistry()
                Else
                    isValidLicenseKey = True
                    gSTRLicenseKey = strLicenseKey
                End If
                lblOneYearEnterprise.Text = lblOneYearEnterprise.Text & " " & MonthName(intAnnualSubscriptionExpirationMonth) & " " & CStr(intAnnualSubscriptionExpirationYear)
                lblOneYearEnterprise.Top = txtNotConnectedToServer.Top + 5
                lblOneYearEnterprise.Left = Me.Width - 20 - lblOneYearEnterprise.Width
                lblOneYearEnterprise.Visible = True
                gintAnnualSubscriptionIteration = 2
            ElseIf gValidateLicenseKey(strLicenseKey) >= 11 Then
                isValidLicenseKey = True
                GSTRLICENSEKEY = strLicenseKey
            Else
                MsgBox("The product license key '" & strLicenseKey & _
                        "' is invalid.  Please try again later or contact product support at support@vendor.example for assistance.", MsgBoxStyle.Information, "Invalid License Key")
            End If
            If isValidLicenseKey Then
                ' Runs after any branch that succeeded and checks the stored global, not the
                ' entered text. A key on this list is rejected even when a branch above accepted
                ' it.
                If GSTRLICENSEKEY = "BlackListedKey" Or _
                   GSTRLICENSEKEY = "AnotherBlacklistedKey" Then
                    isValidLicenseKey = False
                    MsgBox("Please contact product support at support@vendor.example regarding your license key.", MsgBoxStyle.Information, "Invalid License Key")
                End If
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        Finally
            ' Restores the cursor in every case. Load sets a wait cursor before its own
            ' five-second pause, and this reset does not affect that.
            Me.Cursor = Cursors.Default
        End Try
        Return isValidLicenseKey
    End Function

    ''' <summary>
    ''' Creates a new, empty search project in the repository and then builds that project's schema.
    ''' Each step fills placeholders in a SQL template stored in resources, choosing the tempdb
    ''' variant when the repository is tempdb. The new project id is left in gstrProjectID. Returns
    ''' the result of the schema step, or True after an exception. The caller checks gstrProjectID
    ''' rather than this return value.
    ''' </summary>
    Private Function NewSearch() As Boolean
        Dim strErrorInSQL As String
        Dim objReader As SqlDataReader
        Dim strQuery As String
        strErrorInSQL = ""
        NewSearch = False
        strQuery = ""

        Try
            Me.Cursor = Cursors.WaitCursor

            If gstrRepositoryDatabaseName = "tempdb" Then
                ' Query type Add with no id, an empty name and no sharing list asks the setup
                ' script to create a new project.
                strQuery = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'Add'")
            Else
                strQuery = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'Add'")
            End If
            strQuery = Replace(strQuery, "<<PROJECTID>>", "NULL")
            strQuery = Replace(strQuery, "<<PROJECTNAME>>", "N''")
            strQuery = Replace(strQuery, "<<PROJECTSHARINGLIST>>", "NULL")

            objReader = gExecuteQueryAndReturnDataReader(0, strQuery, gconnRepository, False, 60)
            If objReader.HasRows = True Then
                ' Every returned row overwrites gstrProjectID, so the first column of the last row
                ' wins. If no rows come back, the id stays as the caller left it, which
                ' mnuNewSearch sets to an empty string.
                While objReader.Read()
                    gstrProjectID = objReader.Item(0).ToString()
                End While
            End If
            ' The reader is closed before the second query runs on the repository connection.
            If objReader.IsClosed = False Then
                objReader.Close()
            End If

            If gstrRepositoryDatabaseName = "tempdb" Then
                ' The project id is inserted into the schema script exactly as the first query
                ' returned it, with no added quoting.
                strQuery = Replace(My.Resources.ProjectSchemaTempdb, "<<PROJECTID>>", gstrProjectID)
            Else
                strQuery = Replace(My.Resources.ProjectSchema, "<<PROJECTID>>", gstrProjectID)
            End If
            NewSearch = gExecuteQueryAndReturnNothing(0, strQuery, 60)

        Catch ex As Exception
            NewSearch = True
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strQuery)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Re-tests the server connection. If that fails, it explains the problem and opens the login
    ''' dialog, which may reconnect and also re-check the repository.
    ''' </summary>
    Private Sub CheckConnectionToServer()

        Try
            gTestServerConnection(Me)
            If gboolConnectedToServer = False Then
                MsgBox("Please establish a connection to the SQL server.", MsgBoxStyle.Information, "Unable to connect to SQL Server")
                ShowLoginForm()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure a usable repository is connected before a repository feature opens. If no
    ''' repository is set, or the connection test fails, the setup dialog opens. Menu states are
    ''' refreshed at the end.
    ''' </summary>
    Private Sub CheckConnectionToRepository()
        Dim boolRepositoryCreated As Boolean
        Dim i As Integer

        Try

            ' tempdb tables are recreated only when not already connected, so an open session
            ' keeps its tempdb data.
            If GSTRREPOSITORYDATABASENAME = "tempdb" And Not gboolConnectedToRepositoryDatabase Then
                boolRepositoryCreated = gCreateRepositoryTables()
                boolRepositoryCreated = gPrepopulateRepositoryTables()

            ElseIf Not GSTRREPOSITORYDATABASENAME = "" And _
                    Not gSTR_DB_DatabaseID(0) = "" And _
                    gSTRCREATEDATABASEOK = "0" Then
                For i = 0 To UBound(gSTR_DB_DatabaseID)
                    If gstrRepositoryDatabaseName = gSTR_DB_DatabaseName(i) Then
                        If gSTR_DB_AlterAnySchemas(i) = "0" Or gSTR_DB_Repository(i) = "0" Or _
                                    gSTR_DB_HasAccess(i) = "0" Or gSTR_DB_CreateTables(i) = "0" Then
                            ' On missing permissions it returns early without refreshing the
                            ' menus. Those keep whatever state they had until the next refresh.
                            MsgBox("Your account does not have adequate permissions in the " & _
                               GSTRREPOSITORYDATABASENAME & " repository database.  " & _
                               "Please make sure your account can alter schemas, create and execute stored procedures, " & _
                               "and create and query tables in this database.  Please correct and restart the search application.", _
                                 MsgBoxStyle.Information, "Inadequte permissions")
                            gboolConnectedToRepositoryDatabase = False
                            Exit Sub
                        End If
                    End If
                Next
            End If

            ' After the setup dialog closes, the check below reads the name again. A repository
            ' chosen in the dialog is therefore tested immediately.
            If gstrRepositoryDatabaseName = "" Then
                MsgBox("This feature requires a search repository database.  Please establish a connection to the repository database.", MsgBoxStyle.Information, "Unable to connect to repository database")
                ShowRepositoryDb()
            End If

            If Not GSTRREPOSITORYDATABASENAME = "" Then
                gTestRepositoryDatabaseConnection(True)
                If gboolConnectedToRepositoryDatabase = False Then
                    MsgBox("This feature requires a search repository database. Please establish a connection to the repository database.", MsgBoxStyle.Information, "Unable to connect to repository database")
                    ShowRepositoryDb()
                End If
            End If
            EnableMenuItemsBasedOnRepository()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enables the search menus and Getting Started links only when the repository is connected.
    ''' Saved Searches also needs at least one existing project, which is checked with a List query.
    ''' </summary>
    Private Sub EnableMenuItemsBasedOnRepository()
        Try

            mnuNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            mnuOptions.Enabled = gboolConnectedToRepositoryDatabase
            mnuSearchSuggestions.Enabled = gboolConnectedToRepositoryDatabase
            lnkNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            lblNewSearch.Enabled = gboolConnectedToRepositoryDatabase
            lnkSuggestions.Enabled = gboolConnectedToRepositoryDatabase
            lblSuggestions.Enabled = gboolConnectedToRepositoryDatabase
            If gboolConnectedToRepositoryDatabase = False Then
                mnuSavedSearches.Enabled = gboolConnectedToRepositoryDatabase
                lnkSaved.Enabled = mnuSavedSearches.Enabled
                lblSaved.Enabled = mnuSavedSearches.Enabled
            Else
                If SavedSearchesExists() Then
                    mnuSavedSearches.Enabled = True
                    lnkSaved.Enabled = mnuSavedSearches.Enabled
                    lblSaved.Enabled = mnuSavedSearches.Enabled
                Else
                    mnuSavedSearches.Enabled = False
                    lnkSaved.Enabled = mnuSavedSearches.Enabled
                    lblSaved.Enabled = mnuSavedSearches.Enabled
                End If
            End If

            ' A repository that is not connected has its name cleared and saved. On the next
            ' start, Load and CheckConnectionToRepository then treat the repository as not set.
            If gboolConnectedToRepositoryDatabase = False Then
                GSTRREPOSITORYDATABASENAME = ""
                gWriteSettingsToRegistry()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the List query returns at least one row. If an exception occurs, the
    ''' function result is never assigned and keeps its default of False.
    ''' </summary>
    Private Function SavedSearchesExists() As Boolean
        Dim objReader As SqlDataReader
        Dim strQuery As String
        strQuery = ""

        Try
            Me.Cursor = Cursors.WaitCursor

            If gstrRepositoryDatabaseName = "tempdb" Then
                strQuery = Replace(My.Resources.ProjectSetupTempdb, "<<QUERYTYPE>>", "N'List'")
            Else
                strQuery = Replace(My.Resources.ProjectSetup, "<<QUERYTYPE>>", "N'List'")
            End If
            strQuery = Replace(strQuery, "<<PROJECTID>>", "NULL")
            strQuery = Replace(strQuery, "<<PROJECTNAME>>", "NULL")
            strQuery = Replace(strQuery, "<<PROJECTSHARINGLIST>>", "NULL")

            objReader = gExecuteQueryAndReturnDataReader(0, strQuery, gconnRepository, False, 60)
            If objReader.HasRows = True Then
                SavedSearchesExists = True
            Else
                SavedSearchesExists = False
            End If
            If objReader.IsClosed = False Then
                objReader.Close()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, strQuery)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    Private Sub mnuConnectSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectSQL.Click

        ShowLoginForm()

    End Sub

    Private Sub mnuConnectRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectRepository.Click

        Try

            ' Focuses an open repository window, but still continues to the server check and the
            ' modal setup dialog.
            If frmSetupRepositoryDb.Visible = True Then
                frmSetupRepositoryDb.Focus()
            End If

            CheckConnectionToServer()
            If gboolConnectedToServer = True Then
                ShowRepositoryDb()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Before the modal login, any of eight helper windows that are visible are disposed, after the
    ''' user agrees. Cancel leaves everything unchanged, and the connection state and panels are not
    ''' updated. Hidden instances of those windows are not disposed.
    ''' </summary>
    Private Sub ShowLoginForm()
        Dim response As MsgBoxResult

        Try

            If frmAbout.Visible = True Or frmSearchSuggestions.Visible = True Or _
                frmViewPermissions.Visible = True Or frmSetupPreferences.Visible = True Or _
                FrmSearchDefinition.Visible = True Or frmSavedSearches.Visible = True Or _
                frmBrowseDatabase.Visible = True Or frmDatabaseProperties.Visible = True Then
                response = MsgBox("Before connecting to SQL server, other opened windows should be closed.  Continue? ", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Close windows before connecting to SQL server")
                If response = vbCancel Then
                    Exit Sub
                End If
            End If
            If frmAbout.Visible = True Then
                frmAbout.Dispose()
            End If
            If frmSearchSuggestions.Visible = True Then
                frmSearchSuggestions.Dispose()
            End If
            If frmViewPermissions.Visible = True Then
                frmViewPermissions.Dispose()
            End If
            If frmSetupPreferences.Visible = True Then
                frmSetupPreferences.Dispose()
            End If
            If FrmSearchDefinition.Visible = True Then
                FrmSearchDefinition.Dispose()
            End If
            If frmSavedSearches.Visible = True Then
                frmSavedSearches.Dispose()
            End If
            If frmBrowseDatabase.Visible = True Then
                frmBrowseDatabase.Dispose()
            End If
            If frmDatabaseProperties.Visible = True Then
                frmDatabaseProperties.Dispose()
            End If

            frmServerLogin.ShowDialog()

            ' After a successful login, the not-connected notice is hidden, the repository is
            ' checked, and the Getting Started panel reappears if its menu item is checked. A
            ' failed login hides the panel and disables that menu item.
            If gboolConnectedToServer = True Then
                txtNotConnectedToServer.Visible = False
                CheckConnectionToRepository()
                mnuDisplayGettingStarted.Enabled = True
                If mnuDisplayGettingStarted.Checked = True Then
                    panGettingStarted.Visible = True
                End If
            Else
                txtNotConnectedToServer.Visible = True
                mnuDisplayGettingStarted.Enabled = False
                panGettingStarted.Visible = False
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Only the four windows that depend on the repository are closed before the modal repository
    ''' setup dialog. Server-only windows such as permissions and browsing stay open.
    ''' </summary>
    Private Sub ShowRepositoryDb()
        Dim response As MsgBoxResult

        Try

            If frmSearchSuggestions.Visible = True Or frmSetupPreferences.Visible = True Or _
                FrmSearchDefinition.Visible = True Or frmSavedSearches.Visible = True Then
                response = MsgBox("Before switching Repository databases, other repository dependent windows that are still opened should be closed.  Continue? ", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Close windows before connecting to SQL server")
                If response = vbCancel Then
                    Exit Sub
                End If
            End If
            If frmSearchSuggestions.Visible = True Then
                frmSearchSuggestions.Dispose()
            End If
            If frmSetupPreferences.Visible = True Then
                frmSetupPreferences.Dispose()
            End If
            If FrmSearchDefinition.Visible = True Then
                FrmSearchDefinition.Dispose()
            End If
            If frmSavedSearches.Visible = True Then
                frmSavedSearches.Dispose()
            End If

            frmSetupRepositoryDb.ShowDialog()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' The Suggestions, Options, New Search and Saved Searches handlers all follow the same
    ''' pattern. They check the server, then the repository, open their window only when both flags
    ''' are True, and refresh the status strip.
    ''' </summary>
    Private Sub mnuSearchSuggestions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearchSuggestions.Click

        Try

            CheckConnectionToServer()
            CheckConnectionToRepository()
            If gboolConnectedToServer = True And _
                gboolConnectedToRepositoryDatabase = True Then
                frmSearchSuggestions.Show()
                frmSearchSuggestions.Focus()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuPermissions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPermissions.Click

        Try

            CheckConnectionToServer()
            If gboolConnectedToServer = True Then
                frmViewPermissions.Show()
                frmViewPermissions.Focus()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptions.Click

        Try

            CheckConnectionToServer()
            CheckConnectionToRepository()
            If gboolConnectedToServer = True And _
                gboolConnectedToRepositoryDatabase = True Then
                frmSetupPreferences.Show()
                frmSetupPreferences.Focus()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        ' Disposing the VB default instance makes the next reference create a new form, so each
        ' click shows a fresh About window.
        frmAbout.Dispose()
        frmAbout.Show()

    End Sub

    Private Sub mnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContents.Click
        Help.ShowHelp(Me, "SQL_Locator_Help.chm", HelpNavigator.AssociateIndex)
    End Sub

    Private Sub mnuNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewSearch.Click
        Try
            CheckConnectionToServer()
            CheckConnectionToRepository()
            If gboolConnectedToServer = True And _
                gboolConnectedToRepositoryDatabase = True Then

                ' Archive-view state and the project id are cleared, so NewSearch starts from an
                ' empty id and the test below reflects only this new project.
                gboolInArchiveMode = False
                gstrShowArchivedExistence = ""
                gstrShowArchivedGetData = ""
                gstrShowArchivedRowCounts = ""
                gstrProjectID = ""
                NewSearch()

                If Not gstrProjectID = "" Then
                    gboolStartAtSavedSearch = False
                    ' The search definition form is recreated through its default instance.
                    ' boolNewSearch is set after Show, so that form's Load handler runs before the
                    ' flag becomes True.
                    FrmSearchDefinition.Dispose()
                    FrmSearchDefinition.Show()
                    FrmSearchDefinition.boolNewSearch = True
                    FrmSearchDefinition.Focus()
                End If

            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuSavedSearches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSavedSearches.Click
        Try
            CheckConnectionToServer()
            CheckConnectionToRepository()
            If gboolConnectedToServer = True And _
               gboolConnectedToRepositoryDatabase = True Then


                gboolInArchiveMode = False
                gstrShowArchivedExistence = ""
                gstrShowArchivedGetData = ""
                gstrShowArchivedRowCounts = ""

                ' Tells the search definition workflow to start from the saved searches list
                ' rather than from a new project.
                gboolStartAtSavedSearch = True

                frmSavedSearches.Show()
                frmSavedSearches.Focus()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Centres the Getting Started panel in the area above the status strip. Each link is placed 4
    ''' pixels inside the right edge of its auto-sized label so the two read as one line. The promo
    ''' and trial labels are right-aligned 20 pixels from the form's edge.
    ''' </summary>
    Private Sub ResizeControls()
        panGettingStarted.Left = (Me.Width - panGettingStarted.Width) / 2
        panGettingStarted.Top = (Me.Height - panGettingStarted.Height - StatusStrip1.Height) / 2
        lblBrowse.AutoSize = True
        lnkBrowse.Left = lblBrowse.Left + lblBrowse.Width - 4
        lblRepository.AutoSize = True
        lnkRepository.Left = lblRepository.Left + lblRepository.Width - 4
        lblNewSearch.AutoSize = True
        lnkNewSearch.Left = lblNewSearch.Left + lblNewSearch.Width - 4
        lblSaved.AutoSize = True
        lnkSaved.Left = lblSaved.Left + lblSaved.Width - 4
        lblDatabaseProperties.AutoSize = True
        lnkDatabaseProperties.Left = lblDatabaseProperties.Left + lblDatabaseProperties.Width - 4
        lblPermissions.AutoSize = True
        lnkPermissions.Left = lblPermissions.Left + lblPermissions.Width - 4
        lblSuggestions.AutoSize = True
        lnkSuggestions.Left = lblSuggestions.Left + lblSuggestions.Width - 4

        lblEnterprisePromo.Top = txtNotConnectedToServer.Top + 5
        lblEnterprisePromo.Left = Me.Width - 20 - lblEnterprisePromo.Width
        lblTrial.Top = txtNotConnectedToServer.Top + 5
        lblTrial.Left = Me.Width - 20 - lblTrial.Width

        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub

    ''' <summary>
    ''' Runs on every resize, including the one triggered by setting WindowState in Load.
    ''' </summary>
    Private Sub frmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ResizeControls()
    End Sub

    Private Sub mnuBrowseDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBrowseDatabase.Click

        Try

            CheckConnectionToServer()
            If gboolConnectedToServer = True Then
                frmBrowseDatabase.Show()
                frmBrowseDatabase.Focus()
            End If
            gRefreshStatusStrip()

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuViewDatabaseProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDatabaseProperties.Click

        Try

            CheckConnectionToServer()
            If gboolConnectedToServer = True Then
                frmDatabaseProperties.Show()
                frmDatabaseProperties.Focus()
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError(Me.Name, "")
        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub lnkBrowse_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBrowse.LinkClicked
        mnuBrowseDatabase.PerformClick()
    End Sub

    Private Sub lnkRepository_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRepository.LinkClicked
        mnuConnectRepository.PerformClick()
    End Sub

    Private Sub lnkSaved_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaved.LinkClicked
        mnuSavedSearches.PerformClick()
    End Sub

    Private Sub lnkDatabaseProperties_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDatabaseProperties.LinkClicked
        mnuViewDatabaseProperties.PerformClick()
    End Sub

    Private Sub lnkPermissions_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPermissions.LinkClicked
        mnuPermissions.PerformClick()
    End Sub

    Private Sub lnkSuggestions_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSuggestions.LinkClicked
        mnuSearchSuggestions.PerformClick()
    End Sub

    Private Sub lnkOptions_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        mnuOptions.PerformClick()
    End Sub

    Private Sub lnkNewSearch_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkNewSearch.LinkClicked
        mnuNewSearch.PerformClick()
    End Sub

    ''' <summary>
    ''' The checked state is stored in gboolShowGettingStarted, which is saved with the other
    ''' settings when the form closes. The panel stays hidden while the not-connected notice is
    ''' visible.
    ''' </summary>
    Private Sub mnuDisplayGettingStarted_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDisplayGettingStarted.CheckStateChanged

        panGettingStarted.Visible = mnuDisplayGettingStarted.Checked
        gboolShowGettingStarted = mnuDisplayGettingStarted.Checked
        If txtNotConnectedToServer.Visible = True Then
            panGettingStarted.Visible = False
        End If

    End Sub

    Private Sub mnuLatestUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLatestUpdate.Click
        InstallUpdateSyncWithInfo()
    End Sub

    ''' <summary>
    ''' Checks for and installs a ClickOnce update, prompting unless the update is required. If the
    ''' program was not installed through ClickOnce network deployment, it does nothing and shows no
    ''' message.
    ''' </summary>
    Public Sub InstallUpdateSyncWithInfo()
        Dim info As UpdateCheckInfo = Nothing

        Try
            If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
                Dim currentApplicationDeployment As System.Deployment.Application.ApplicationDeployment = System.Deployment.Application.ApplicationDeployment.CurrentDeployment

                Me.Cursor = Cursors.WaitCursor
                Try
                    info = currentApplicationDeployment.CheckForDetailedUpdate()
                Catch dde As DeploymentDownloadException
                    MessageBox.Show("The new version of the application cannot be downloaded at this time. " & vbLf & vbLf & _
                    "Please check your network connection, or try again later. Error: " + dde.Message)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Catch ioe As InvalidOperationException
                    MessageBox.Show("This application cannot be updated. It is likely not a ClickOnce application. Error: " + ioe.Message)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End Try
                Me.Cursor = Cursors.Default

                If info.UpdateAvailable Then
                    Dim doUpdate As Boolean = True

                    ' An optional update needs OK to proceed. A required update is announced and
                    ' then always installed.
                    If Not info.IsUpdateRequired Then
                        Dim dr As DialogResult = MessageBox.Show("An update is available. Would you like to update the application now?", "Update Available", MessageBoxButtons.OKCancel)
                        If Not (System.Windows.Forms.DialogResult.OK = dr) Then
                            doUpdate = False
                        End If
                    Else
                        ' Display a message that the app MUST reboot. Display the minimum required version.
                        MessageBox.Show("This application has detected a mandatory update from your current " & _
                            "version to version " & info.MinimumRequiredVersion.ToString() & _
                            ". The application will now install the update and restart.", _
                            "Update Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    If doUpdate Then
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            ' On success the program restarts, so the cursor reset below only runs
                            ' when the install fails with a download error.
                            currentApplicationDeployment.Update()
                            MessageBox.Show("The application has been upgraded, and will now restart.")
                            Application.Restart()
                        Catch dde As DeploymentDownloadException
                            MessageBox.Show("Cannot install the latest version of the application. " & vbLf & vbLf & _
                            "Please check your network connection, or try again later.")
                        End Try
                        Me.Cursor = Cursors.Default
                    End If
                Else
                    MsgBox("No new application updates were detected.", MsgBoxStyle.Information, "No Application Updates Available")
                End If
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Unchecking the menu item raises CheckStateChanged, which hides the panel and stores the
        ' preference.
        mnuDisplayGettingStarted.Checked = False
    End Sub

    Private Sub panGettingStarted_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panGettingStarted.Paint

    End Sub
End Class
