Imports System.Data.SqlClient
Imports Microsoft.Win32

''' <summary>
''' The globals shared by every form: connections, login values, the repository, the search in
''' hand, export settings, the shared window size, the permission arrays and the licence values,
''' with the helpers that run the scripts, keep the settings and log errors.
''' </summary>
Module modGlobal

    ''' <summary>
    ''' The first argument of the query helpers: which shared connection a script runs on.
    ''' </summary>
    Public Enum SqlQueryType
        Action = 0      ' the repository database, gconnRepository
        Master = 1      ' the server's master database, gconnMaster
    End Enum

    Public Const GSTRAPPLICATIONEDITION As String = "Enterprise"
    ' The repository version that ValidateRepository returns for a current repository.
    Public Const gstrBackendVersion As String = "1.0"

    Private Const REGISTRY_KEY As String = "Software\SQLLocator"

    'connections
    Public gconnMaster As New SqlConnection
    Public gconnRepository As New SqlConnection
    Public gconnBuilder As New SqlConnectionStringBuilder
    Public gstrMasterConnectionString As String = ""
    Public gstrMasterAsyncConnectionString As String = ""
    Public gstrRepositoryConnectionString As String = ""
    Public gstrRepositoryAsyncConnectionString As String = ""
    Public gboolConnectedToServer As Boolean = False
    Public gboolConnectedToRepositoryDatabase As Boolean = False
    Public gboolError As Boolean = False

    'login
    Public gstrSQLServerName As String = ""
    Public gstrSQLServerList As String = ""
    Public gstrAuthenticationType As String = ""
    Public gstrSQLUsername As String = ""
    Public gstrPassword As String = ""
    Public gstrConnectionTimeout As String = "15"
    Public gstrMasterDatabase As String = "master"
    Public gstrWindowsUsername As String = ""
    Public gstrServerEdition As String = ""
    Public gstrDefaultLanguageID As String = ""
    Public gstrDefaultLanguageName As String = ""
    Public gstrServerProduct As String = ""
    Public gstrServerProductLevel As String = ""

    'repository and the search in hand
    Public gstrRepositoryDatabaseName As String = ""
    Public gstrCreateDatabaseOK As String = "0"
    Public gstrProjectID As String = ""
    Public gboolInArchiveMode As Boolean = False
    Public gboolStartAtSavedSearch As Boolean = False
    Public gboolCloseSearchForms As Boolean = False
    Public gboolSomethingOnFormChanged As Boolean = False
    Public gboolSuppressViewTip As Boolean = False
    Public gboolUseMultipleThreads As Boolean = True
    Public gstrShowArchivedExistence As String = ""
    Public gstrShowArchivedGetData As String = ""
    Public gstrShowArchivedRowCounts As String = ""
    Public gstrShowArchivedUpdateScript As String = ""
    Public gstrShowArchivedDeleteScript As String = ""
    Public gintMaximumSearchTimeQuantity As Integer = 0
    Public gintMaximumSearchTimeUnitListIndex As Integer = -1
    Public gstrScheduleDate As String = ""
    Public gstrScheduleTime As String = ""
    Public gstrSpecialText As String = ""
    Public gstrScriptForm As String = ""
    Public gstrBrowseTOP As String = ""

    'export
    Public gstrExportFormat As String = ""
    Public gstrExportFileSpec As String = ""
    Public gboolExportIncludeColumnHeader As Boolean = True
    Public gboolExportOneFile As Boolean = True
    Public gstrExportFieldDelimiter As String = ""
    Public gstrExportRecordDelimiter As String = ""
    Public gstrExportReplaceDelimiter As String = ""
    Public gstrSaveToDatabaseName As String = ""

    'one window size shared by the resizable forms
    Public gboolPreviousWindowMaximized As Boolean = False
    Public glngPreviousWindowHeight As Long = 0
    Public glngPreviousWindowWidth As Long = 0
    Public gboolShowGettingStarted As Boolean = True

    'noise words, word endings, spelling
    Public gstrNoiseWords(0) As String
    Public gstrWordEndings(0) As String
    Public gstrValidateNoiseWords As String = "0"
    Public gstrValidateWordEndings As String = "0"
    Public gstrWordSeparator As String = " "
    Public gstrSpellingSuggestions() As String = {""}
    Public gstrForSpelling() As String = {""}
    Public gstrSynonymSuggestions() As String = {""}
    Public gstrForSynonym() As String = {""}
    Public gstrAntonymSuggestions() As String = {""}
    Public gstrForAntonym() As String = {""}

    'database permissions, parallel arrays; gstr_DB_DatabaseID(0) = "" means none is loaded
    Public gstr_DB_DatabaseID() As String = {""}
    Public gstr_DB_DatabaseName() As String = {""}
    Public gstr_DB_AlterAnySchemas() As String = {""}
    Public gstr_DB_CreateTables() As String = {""}
    Public gstr_DB_HasAccess() As String = {""}
    Public gstr_DB_CanSelect() As String = {""}
    Public gstr_DB_CanInsert() As String = {""}
    Public gstr_DB_CanUpdate() As String = {""}
    Public gstr_DB_CanDelete() As String = {""}
    Public gstr_DB_Repository() As String = {""}
    Public gstr_DB_SystemDatabaseInd() As String = {""}
    Public gstr_DB_StateDesc() As String = {""}
    Public gstr_DB_UserAccessDesc() As String = {""}
    Public gstr_DB_IsReadOnly() As String = {""}
    Public gstr_DB_DatabaseType() As String = {""}

    'licence
    Public gstrLicenseKey As String = ""
    Public gstrEmailAddress As String = ""
    Public gstrTrialMonth As String = ""
    Public gstrTrialYear As String = ""
    Public gstrAnnualSubscriptionExpirationMonth As String = ""
    Public gstrAnnualSubscriptionExpirationYear As String = ""
    Public gintTrialCalledHome As Integer = 0
    Public gintEnterpriseCalledHome As Integer = 0
    Public gintAnnualSubscriptionIteration As Integer = 0

    ''' <summary>
    ''' Opens the shared connection of the query type when it is closed, with the connection string
    ''' of the current login.
    ''' </summary>
    Private Sub OpenConnection(ByVal intQueryType As SqlQueryType, ByVal conn As SqlConnection)
        If conn.State <> ConnectionState.Closed Then Exit Sub
        If intQueryType = SqlQueryType.Master Then
            conn.ConnectionString = gstrMasterConnectionString
        Else
            conn.ConnectionString = gstrRepositoryConnectionString
        End If
        conn.Open()
    End Sub

    ''' <summary>
    ''' Runs a script and returns its open reader; the caller closes it. On an error the error is
    ''' shown and logged, gboolError is True and Nothing is returned. boolFlag is False in every
    ''' caller and is not used.
    ''' </summary>
    Public Function gExecuteQueryAndReturnDataReader(ByVal intQueryType As SqlQueryType, ByVal strQuery As String, _
            ByVal conn As SqlConnection, Optional ByVal boolFlag As Boolean = False, _
            Optional ByVal intTimeout As Integer = 60) As SqlDataReader
        Dim cmd As SqlCommand
        gboolError = False
        Try
            OpenConnection(intQueryType, conn)
            cmd = New SqlCommand(strQuery, conn)
            cmd.CommandTimeout = intTimeout
            Return cmd.ExecuteReader()
        Catch ex As Exception
            gboolError = True
            MsgBox("The query failed - " & Err.Description, MsgBoxStyle.Critical, "Query Error")
            gLogError("modGlobal", strQuery)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs a script that returns no rows. Returns True, and sets gboolError, on an error, which is
    ''' shown and logged here.
    ''' </summary>
    Public Function gExecuteQueryAndReturnNothing(ByVal intQueryType As SqlQueryType, ByVal strQuery As String, _
            Optional ByVal intTimeout As Integer = 60) As Boolean
        Dim conn As SqlConnection
        Dim cmd As SqlCommand
        gboolError = False
        Try
            If intQueryType = SqlQueryType.Master Then conn = gconnMaster Else conn = gconnRepository
            OpenConnection(intQueryType, conn)
            cmd = New SqlCommand(strQuery, conn)
            cmd.CommandTimeout = intTimeout
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            gboolError = True
            MsgBox("The query failed - " & Err.Description, MsgBoxStyle.Critical, "Query Error")
            gLogError("modGlobal", strQuery)
        End Try
        Return gboolError
    End Function

    ''' <summary>
    ''' Appends the time, the form, the current Err and the query to the error log in the user's
    ''' local application data folder. Called from Catch blocks; it never throws.
    ''' </summary>
    Public Sub gLogError(ByVal strFormName As String, Optional ByVal strQuery As String = "")
        Dim strFolder As String
        Try
            strFolder = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SQLLocator")
            System.IO.Directory.CreateDirectory(strFolder)
            System.IO.File.AppendAllText(System.IO.Path.Combine(strFolder, "ErrorLog.txt"), _
                Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & strFormName & vbTab & Err.Number & vbTab & _
                Err.Description & vbCrLf & strQuery & vbCrLf & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the current Timer value in whole seconds, carried past midnight when lngStartTime
    ''' was read on the previous day.
    ''' </summary>
    Public Function gCurrentTimerSeconds(ByVal lngStartTime As Long) As Long
        Dim lngNow As Long = CLng(DateAndTime.Timer)
        If lngNow < lngStartTime Then
            lngNow = lngNow + 86400
        End If
        Return lngNow
    End Function

    Private Function RegistryValue(ByVal key As RegistryKey, ByVal strName As String, ByVal strDefault As String) As String
        Return CStr(key.GetValue(strName, strDefault))
    End Function

    ''' <summary>
    ''' Reads the settings from HKCU\Software\SQLLocator, with defaults for absent values. The
    ''' password is not kept.
    ''' </summary>
    Public Sub gReadSettingsFromRegistry()
        Dim key As RegistryKey
        Try
            key = Registry.CurrentUser.CreateSubKey(REGISTRY_KEY)
            gstrSQLServerName = RegistryValue(key, "SQLServerName", "")
            gstrSQLServerList = RegistryValue(key, "SQLServerList", "")
            gstrAuthenticationType = RegistryValue(key, "AuthenticationType", "SQL Server Authentication")
            gstrSQLUsername = RegistryValue(key, "SQLUsername", "")
            gstrConnectionTimeout = RegistryValue(key, "ConnectionTimeout", "15")
            If Not IsNumeric(gstrConnectionTimeout) OrElse CInt(gstrConnectionTimeout) < 1 OrElse CInt(gstrConnectionTimeout) > 2400 Then gstrConnectionTimeout = "15"
            gstrRepositoryDatabaseName = RegistryValue(key, "RepositoryDatabaseName", "")
            gboolShowGettingStarted = CBool(RegistryValue(key, "ShowGettingStarted", "True"))
            gboolUseMultipleThreads = CBool(RegistryValue(key, "UseMultipleThreads", "True"))
            gstrLicenseKey = RegistryValue(key, "LicenseKey", "")
            gstrEmailAddress = RegistryValue(key, "EmailAddress", "")
            gstrTrialMonth = RegistryValue(key, "TrialMonth", "")
            gstrTrialYear = RegistryValue(key, "TrialYear", "")
            gstrAnnualSubscriptionExpirationMonth = RegistryValue(key, "AnnualSubscriptionExpirationMonth", "")
            gstrAnnualSubscriptionExpirationYear = RegistryValue(key, "AnnualSubscriptionExpirationYear", "")
            gintTrialCalledHome = CInt(RegistryValue(key, "TrialCalledHome", "0"))
            gintEnterpriseCalledHome = CInt(RegistryValue(key, "EnterpriseCalledHome", "0"))
            gintAnnualSubscriptionIteration = CInt(RegistryValue(key, "AnnualSubscriptionIteration", "0"))
            gstrExportFormat = RegistryValue(key, "ExportFormat", "")
            gstrExportFileSpec = RegistryValue(key, "ExportFileSpec", "")
            gboolExportOneFile = CBool(RegistryValue(key, "ExportOneFile", "True"))
            gboolExportIncludeColumnHeader = CBool(RegistryValue(key, "ExportIncludeColumnHeader", "True"))
            gstrExportFieldDelimiter = RegistryValue(key, "ExportFieldDelimiter", "")
            gstrExportRecordDelimiter = RegistryValue(key, "ExportRecordDelimiter", "")
            gstrExportReplaceDelimiter = RegistryValue(key, "ExportReplaceDelimiter", "")
            key.Close()
        Catch ex As Exception
            MsgBox("Unable to read the settings - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal")
        End Try
    End Sub

    Public Sub gWriteSettingsToRegistry()
        Dim key As RegistryKey
        Try
            key = Registry.CurrentUser.CreateSubKey(REGISTRY_KEY)
            key.SetValue("SQLServerName", gstrSQLServerName & "")
            key.SetValue("SQLServerList", gstrSQLServerList & "")
            key.SetValue("AuthenticationType", gstrAuthenticationType & "")
            key.SetValue("SQLUsername", gstrSQLUsername & "")
            key.SetValue("ConnectionTimeout", gstrConnectionTimeout & "")
            key.SetValue("RepositoryDatabaseName", gstrRepositoryDatabaseName & "")
            key.SetValue("ShowGettingStarted", CStr(gboolShowGettingStarted))
            key.SetValue("UseMultipleThreads", CStr(gboolUseMultipleThreads))
            key.SetValue("LicenseKey", gstrLicenseKey & "")
            key.SetValue("EmailAddress", gstrEmailAddress & "")
            key.SetValue("TrialMonth", gstrTrialMonth & "")
            key.SetValue("TrialYear", gstrTrialYear & "")
            key.SetValue("AnnualSubscriptionExpirationMonth", gstrAnnualSubscriptionExpirationMonth & "")
            key.SetValue("AnnualSubscriptionExpirationYear", gstrAnnualSubscriptionExpirationYear & "")
            key.SetValue("TrialCalledHome", CStr(gintTrialCalledHome))
            key.SetValue("EnterpriseCalledHome", CStr(gintEnterpriseCalledHome))
            key.SetValue("AnnualSubscriptionIteration", CStr(gintAnnualSubscriptionIteration))
            key.SetValue("ExportFormat", gstrExportFormat & "")
            key.SetValue("ExportFileSpec", gstrExportFileSpec & "")
            key.SetValue("ExportOneFile", CStr(gboolExportOneFile))
            key.SetValue("ExportIncludeColumnHeader", CStr(gboolExportIncludeColumnHeader))
            key.SetValue("ExportFieldDelimiter", gstrExportFieldDelimiter & "")
            key.SetValue("ExportRecordDelimiter", gstrExportRecordDelimiter & "")
            key.SetValue("ExportReplaceDelimiter", gstrExportReplaceDelimiter & "")
            key.Close()
        Catch ex As Exception
            MsgBox("Unable to save the settings - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the shared connections and empties the connection pools, so that the next login
    ''' opens new connections (pooled ones are dead after the server has restarted).
    ''' </summary>
    Public Sub gCloseAllConnections()
        Try
            If gconnMaster.State <> ConnectionState.Closed Then gconnMaster.Close()
            If gconnRepository.State <> ConnectionState.Closed Then gconnRepository.Close()
            SqlConnection.ClearAllPools()
        Catch ex As Exception
            gLogError("modGlobal")
        End Try
    End Sub

    Public Sub gRefreshStatusStrip()
        Try
            With frmMain
                .lblServerName.Text = "SQL Server: " & IIf(gboolConnectedToServer, gstrSQLServerName, "")
                .lblRepositoryDatabase.Text = "Repository Database: " & IIf(gboolConnectedToRepositoryDatabase, gstrRepositoryDatabaseName, "")
                .lblUsername.Text = "Username: " & IIf(gboolConnectedToServer, gstrWindowsUsername, "")
            End With
        Catch ex As Exception
            gLogError("modGlobal")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True, after telling the user, when the text holds something that could end or
    ''' comment out the statement it is spliced into.
    ''' </summary>
    Public Function gCheckForSQLInjection(ByVal strText As String) As Boolean
        Dim strPattern As String
        For Each strPattern In New String() {";", "--", "/*", "*/", "xp_"}
            If InStr(strText, strPattern, CompareMethod.Text) > 0 Then
                MsgBox("The text may not contain """ & strPattern & """.  Please change it and try again.", MsgBoxStyle.Information, "Invalid Text")
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Splits the text at each delimiter; empty parts are kept and "" gives one empty part.
    ''' </summary>
    Public Function WordParser(ByVal strText As String, ByVal strDelimiter As String) As String()
        Return Split(strText, strDelimiter)
    End Function

    ''' <summary>
    ''' Opens the master connection when it is closed and sets gboolConnectedToServer. A failure is
    ''' passed on to the login form, which shows its own message; other forms test the flag.
    ''' </summary>
    Public Sub gTestServerConnection(ByVal frm As Form)
        Try
            OpenConnection(SqlQueryType.Master, gconnMaster)
            gboolConnectedToServer = True
        Catch ex As Exception
            gboolConnectedToServer = False
            gLogError(frm.Name)
            If TypeOf frm Is frmServerLogin Then Throw
        End Try
    End Sub

    ''' <summary>
    ''' Makes the named database the repository: its connection strings are rebuilt from the login's
    ''' builder and the repository connection is closed, to reopen on the new strings. True on
    ''' failure.
    ''' </summary>
    Public Function gSaveRepositoryDBConnection(ByVal strDatabaseName As String) As Boolean
        Try
            gstrRepositoryDatabaseName = strDatabaseName
            gconnBuilder.Item("Initial Catalog") = gstrRepositoryDatabaseName
            gstrRepositoryConnectionString = gconnBuilder.ConnectionString
            gstrRepositoryAsyncConnectionString = gconnBuilder.ConnectionString
            If gconnRepository.State <> ConnectionState.Closed Then gconnRepository.Close()
            Return False
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Sets gstrCreateDatabaseOK to "1" or "0". True on failure.
    ''' </summary>
    Public Function gGetCreateDatabaseOK() As Boolean
        Dim dr As SqlDataReader
        Dim strQuery As String
        gstrCreateDatabaseOK = "0"
        strQuery = Replace(My.Resources.PermissionMaint, "<<QUERYTYPE>>", "N'GetCreateDatabaseOK'")
        strQuery = Replace(strQuery, "<<DATABASENAME>>", "NULL")
        strQuery = Replace(strQuery, "<<OBJECTID>>", "NULL")
        Try
            dr = gExecuteQueryAndReturnDataReader(SqlQueryType.Master, strQuery, gconnMaster)
            If dr Is Nothing Then Return True
            While dr.Read
                gstrCreateDatabaseOK = dr(0).ToString
            End While
            dr.Close()
            Return False
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal", strQuery)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Reloads the gstr_DB_* arrays, one entry a database. True on failure.
    ''' </summary>
    Public Function gGetDatabasePermissions() As Boolean
        ' PermissionMaint's columns: ID, name, the eight permission and repository flags, the
        ' system database flag, state, user access and read-only. With no database, every array
        ' keeps one "" entry.
        Dim dr As SqlDataReader
        Dim strQuery As String
        Dim lstRows As New List(Of String())
        Dim strRow() As String
        Dim i, j As Integer
        strQuery = Replace(My.Resources.PermissionMaint, "<<QUERYTYPE>>", "N'GetDatabasePermissions'")
        strQuery = Replace(strQuery, "<<DATABASENAME>>", "NULL")
        strQuery = Replace(strQuery, "<<OBJECTID>>", "NULL")
        Try
            dr = gExecuteQueryAndReturnDataReader(SqlQueryType.Master, strQuery, gconnMaster)
            If dr Is Nothing Then Return True
            While dr.Read
                ReDim strRow(13)
                For j = 0 To 13
                    strRow(j) = dr(j).ToString
                Next
                lstRows.Add(strRow)
            End While
            dr.Close()
            If lstRows.Count = 0 Then lstRows.Add(New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", ""})

            i = lstRows.Count - 1
            ReDim gstr_DB_DatabaseID(i)
            ReDim gstr_DB_DatabaseName(i)
            ReDim gstr_DB_AlterAnySchemas(i)
            ReDim gstr_DB_CreateTables(i)
            ReDim gstr_DB_HasAccess(i)
            ReDim gstr_DB_CanSelect(i)
            ReDim gstr_DB_CanInsert(i)
            ReDim gstr_DB_CanUpdate(i)
            ReDim gstr_DB_CanDelete(i)
            ReDim gstr_DB_Repository(i)
            ReDim gstr_DB_SystemDatabaseInd(i)
            ReDim gstr_DB_StateDesc(i)
            ReDim gstr_DB_UserAccessDesc(i)
            ReDim gstr_DB_IsReadOnly(i)
            ReDim gstr_DB_DatabaseType(i)
            For i = 0 To lstRows.Count - 1
                strRow = lstRows(i)
                gstr_DB_DatabaseID(i) = strRow(0)
                gstr_DB_DatabaseName(i) = strRow(1)
                gstr_DB_AlterAnySchemas(i) = strRow(2)
                gstr_DB_CreateTables(i) = strRow(3)
                gstr_DB_HasAccess(i) = strRow(4)
                gstr_DB_CanSelect(i) = strRow(5)
                gstr_DB_CanInsert(i) = strRow(6)
                gstr_DB_CanUpdate(i) = strRow(7)
                gstr_DB_CanDelete(i) = strRow(8)
                gstr_DB_Repository(i) = strRow(9)
                gstr_DB_SystemDatabaseInd(i) = strRow(10)
                gstr_DB_StateDesc(i) = strRow(11)
                gstr_DB_UserAccessDesc(i) = strRow(12)
                gstr_DB_IsReadOnly(i) = strRow(13)
                gstr_DB_DatabaseType(i) = ""
            Next
            Return False
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal", strQuery)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Sets gboolConnectedToRepositoryDatabase. True on failure, quietly when the repository
    ''' objects are missing or old.
    ''' </summary>
    Public Function gTestRepositoryDatabaseConnection(ByVal boolValidate As Boolean) As Boolean
        ' Opens the repository connection; the repository objects must be there, and with
        ' boolValidate the stored RepositoryVersion must also equal gstrBackendVersion. Every
        ' failure is quiet: the callers create the repository or show their own message.
        Dim cmd As SqlCommand
        gboolConnectedToRepositoryDatabase = False
        If gstrRepositoryDatabaseName = "" Then Return True
        Try
            OpenConnection(SqlQueryType.Action, gconnRepository)
            cmd = New SqlCommand("IF OBJECT_ID(N'SQLLocator.RepositorySetting') IS NOT NULL " & _
                "SELECT SettingValue FROM SQLLocator.RepositorySetting WHERE SettingName = N'RepositoryVersion'", gconnRepository)
            Dim strVersion As String = cmd.ExecuteScalar() & ""
            If strVersion = "" OrElse (boolValidate AndAlso strVersion <> gstrBackendVersion) Then Return True
            gboolConnectedToRepositoryDatabase = True
            Return False
        Catch ex As Exception
            gLogError("modGlobal")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Makes the schema SQLLocator and the repository tables where missing. True on failure.
    ''' </summary>
    Public Function gCreateRepositoryTables() As Boolean
        If gExecuteQueryAndReturnNothing(SqlQueryType.Action, My.Resources.SchemaName) Then Return True
        If gstrRepositoryDatabaseName = "tempdb" Then
            Return gExecuteQueryAndReturnNothing(SqlQueryType.Action, My.Resources.SchemasTempdb)
        Else
            Return gExecuteQueryAndReturnNothing(SqlQueryType.Action, My.Resources.Schemas)
        End If
    End Function

    ''' <summary>
    ''' Adds the default rows that are missing: data types, special characters, noise words, word
    ''' endings and settings, the last with the repository version. True on failure.
    ''' </summary>
    Public Function gPrepopulateRepositoryTables() As Boolean
        Dim strQuery(4) As String
        Dim i As Integer
        If gstrRepositoryDatabaseName = "tempdb" Then
            strQuery(0) = My.Resources.DataTypeSetupTempdb
            strQuery(1) = My.Resources.CharacterMapSetupTempdb
            strQuery(2) = My.Resources.NoiseWordSetupTempdb
            strQuery(3) = My.Resources.WordEndingSetupTempdb
            strQuery(4) = My.Resources.RepositorySettingSetupTempdb
        Else
            strQuery(0) = My.Resources.DataTypeSetup
            strQuery(1) = My.Resources.CharacterMapSetup
            strQuery(2) = My.Resources.NoiseWordSetup
            strQuery(3) = My.Resources.WordEndingSetup
            strQuery(4) = My.Resources.RepositorySettingSetup
        End If
        For i = 0 To 4
            strQuery(i) = Replace(strQuery(i), "<<QUERYTYPE>>", "N'Prepopulate'")
            strQuery(i) = Replace(strQuery(i), "<<NOISEWORD>>", "NULL")
            strQuery(i) = Replace(strQuery(i), "<<ENDING>>", "NULL")
            strQuery(i) = Replace(strQuery(i), "<<SETTINGVALUE>>", "N'" & gstrBackendVersion & "'")
            If gExecuteQueryAndReturnNothing(SqlQueryType.Action, strQuery(i)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reloads gstrNoiseWords from the repository, in order (an empty array when there are none),
    ''' and gstrValidateNoiseWords ("1" or "0").
    ''' </summary>
    Public Sub gGetNoiseWords()
        gstrNoiseWords = ReadWordList(My.Resources.NoiseWordSetup, My.Resources.NoiseWordSetupTempdb, "<<NOISEWORD>>", "N'GetNoiseWords'")
        gstrValidateNoiseWords = ReadRepositorySwitch("N'GetValidateNoiseWords'")
    End Sub

    ''' <summary>
    ''' Reloads gstrWordEndings from the repository, in order (an empty array when there are none),
    ''' and gstrValidateWordEndings ("1" or "0").
    ''' </summary>
    Public Sub gGetWordEndings()
        gstrWordEndings = ReadWordList(My.Resources.WordEndingSetup, My.Resources.WordEndingSetupTempdb, "<<ENDING>>", "N'GetWordEndings'")
        gstrValidateWordEndings = ReadRepositorySwitch("N'GetValidateWordEndings'")
    End Sub

    ''' <summary>
    ''' The words that a setup script's Get query type lists, run with the script's tempdb twin when
    ''' the repository is tempdb.
    ''' </summary>
    Private Function ReadWordList(ByVal strScript As String, ByVal strScriptTempdb As String, ByVal strWordPlaceholder As String, ByVal strQueryType As String) As String()
        If gstrRepositoryDatabaseName = "tempdb" Then strScript = strScriptTempdb
        Return ReadRepositoryColumn(Replace(Replace(strScript, "<<QUERYTYPE>>", strQueryType), strWordPlaceholder, "NULL"))
    End Function

    ''' <summary>
    ''' Column 0 of every row of a repository query, as text; none when the query fails (the
    ''' failure is shown and logged).
    ''' </summary>
    Private Function ReadRepositoryColumn(ByVal strQuery As String) As String()
        Dim lstValues As New List(Of String)
        Dim rdr As SqlDataReader
        Try
            rdr = gExecuteQueryAndReturnDataReader(SqlQueryType.Action, strQuery, gconnRepository)
            If Not rdr Is Nothing Then
                Do While rdr.Read
                    lstValues.Add(rdr(0).ToString)
                Loop
                rdr.Close()
            End If
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal", strQuery)
        End Try
        Return lstValues.ToArray
    End Function

    ''' <summary>
    ''' A repository on/off setting read with RepositorySettingSetup: "1" when it is on, else "0".
    ''' </summary>
    Private Function ReadRepositorySwitch(ByVal strQueryType As String) As String
        Dim strQuery As String
        Dim strValues() As String
        If gstrRepositoryDatabaseName = "tempdb" Then strQuery = My.Resources.RepositorySettingSetupTempdb Else strQuery = My.Resources.RepositorySettingSetup
        strQuery = Replace(Replace(strQuery, "<<QUERYTYPE>>", strQueryType), "<<SETTINGVALUE>>", "NULL")
        strValues = ReadRepositoryColumn(strQuery)
        If strValues.Length > 0 AndAlso strValues(UBound(strValues)) = "1" Then Return "1"
        Return "0"
    End Function

    ''' <summary>
    ''' Fills the spelling, synonym and antonym arrays for each word of the text. False on success.
    ''' </summary>
    Public Function gGetSpellingSynonymsAntonym(ByVal strText As String) As Boolean
        ' Word gives, for each space-separated word, its spelling suggestions (none for a word it
        ' knows), the synonyms of each of its meanings and its antonyms. Each suggestion array runs
        ' parallel to its gstrFor* array, which holds the word the suggestion is for, and ends with
        ' an empty slot: the callers read element 0 even when nothing was found, and
        ' frmSpellCheckAndSynonyms reads synonyms and antonyms only up to UBound - 1.
        ' Returns False on success, True after an error has been shown.
        Dim wrdApp As Word.Application = Nothing
        Dim objSynonymInfo As Word.SynonymInfo
        Dim intSpelling, intSynonym, intAntonym, intFirstSynonym, intMeaning As Integer

        Try
            ReDim gstrSpellingSuggestions(0)
            ReDim gstrForSpelling(0)
            ReDim gstrSynonymSuggestions(0)
            ReDim gstrForSynonym(0)
            ReDim gstrAntonymSuggestions(0)
            ReDim gstrForAntonym(0)

            wrdApp = New Word.Application
            For Each strWord As String In Split(strText, " ")
                If strWord <> "" Then
                    For Each objSuggestion As Word.SpellingSuggestion In wrdApp.GetSpellingSuggestions(strWord)
                        gstrSpellingSuggestions(intSpelling) = objSuggestion.Name
                        gstrForSpelling(intSpelling) = strWord
                        intSpelling += 1
                        ReDim Preserve gstrSpellingSuggestions(intSpelling)
                        ReDim Preserve gstrForSpelling(intSpelling)
                    Next

                    objSynonymInfo = wrdApp.SynonymInfo(strWord)
                    If objSynonymInfo.Found = True Then
                        ' A synonym listed under several meanings is kept once for the word.
                        intFirstSynonym = intSynonym
                        For intMeaning = 1 To objSynonymInfo.MeaningCount
                            For Each strSynonym As String In objSynonymInfo.SynonymList(intMeaning)
                                If Array.IndexOf(gstrSynonymSuggestions, strSynonym, intFirstSynonym) < 0 Then
                                    gstrSynonymSuggestions(intSynonym) = strSynonym
                                    gstrForSynonym(intSynonym) = strWord
                                    intSynonym += 1
                                    ReDim Preserve gstrSynonymSuggestions(intSynonym)
                                    ReDim Preserve gstrForSynonym(intSynonym)
                                End If
                            Next
                        Next

                        For Each strAntonym As String In objSynonymInfo.AntonymList
                            gstrAntonymSuggestions(intAntonym) = strAntonym
                            gstrForAntonym(intAntonym) = strWord
                            intAntonym += 1
                            ReDim Preserve gstrAntonymSuggestions(intAntonym)
                            ReDim Preserve gstrForAntonym(intAntonym)
                        Next
                    End If
                End If
            Next
            wrdApp.Quit()
            Return False

        Catch ex As Exception
            MsgBox("Could not get suggestions from Microsoft Word - " & Err.Description, MsgBoxStyle.Critical)
            gLogError("modGlobal")
            If Not wrdApp Is Nothing Then wrdApp.Quit()
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Would report the edition and licence to the vendor. Nothing is sent: the vendor's service is
    ''' not rebuilt. The counter of calls still goes up, as after a call.
    ''' </summary>
    Public Sub gCallHome()
        If GSTRAPPLICATIONEDITION = "Trial" Then
            gintTrialCalledHome = gintTrialCalledHome + 1
        Else
            gintEnterpriseCalledHome = gintEnterpriseCalledHome + 1
        End If
    End Sub

    ''' <summary>
    ''' The licence key validators give a score where 11 or more is valid. No key scheme is made, so
    ''' no key is accepted.
    ''' </summary>
    Public Function gValidateLicenseKey(ByVal strLicenseKey As String) As Integer
        Return 0
    End Function

    Public Function gValidateOneYearLicenseKeyIteration1(ByVal strLicenseKey As String) As Integer
        Return 0
    End Function

    Public Function gValidateOneYearLicenseKeyIteration2(ByVal strLicenseKey As String) As Integer
        Return 0
    End Function

End Module
