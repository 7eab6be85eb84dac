Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Runs two UI sessions against a small database of place names and a repository of its own, and
''' checks the results through the forms, the registry and direct SQL on the repository.
''' </summary>
Public Class SuggestionsPreferencesTests

    ''' <summary>
    ''' As a new user behind the licence check: Collect Search Suggestions from a database
    ''' holding "Smithfield", "London" and "Paris" shows the count and the database; typing "smi" in a
    ''' new search offers Smithfield; Remove All Suggestions empties them. In Options, 5 suggestions,
    ''' no views and one connection are saved and found again in Options, the registry and a new
    ''' search; the noise word "the" is added, its validation switched on, a search for "the" is
    ''' refused, and once deleted it is gone from the list.
    ''' </summary>
    <Fact>
    Public Sub CollectSuggestionsAndKeepPreferences()
        ' One name serves as the database to create, the item picked in each database list, and
        ' the value expected in the collected-databases grid.
        Const DATA As String = "SuggestionsTestsPlaces"
        Dim main As frmMain = Nothing
        Dim titles As List(Of String)
        Dim shown As New List(Of String)
        Dim done As Boolean

        ' The set-up can run again: the database and table are made only when missing, and the
        ' rows are deleted and inserted each time, so the suggestion count is always 3.
        Sql("IF DB_ID(N'" & DATA & "') IS NULL CREATE DATABASE " & DATA)
        Sql("IF OBJECT_ID(N'" & DATA & ".dbo.Place') IS NULL CREATE TABLE " & DATA & ".dbo.Place (PlaceID int PRIMARY KEY, Name nvarchar(50))")
        Sql("DELETE FROM " & DATA & ".dbo.Place; INSERT INTO " & DATA & ".dbo.Place VALUES (1, N'Smithfield'); " &
            "INSERT INTO " & DATA & ".dbo.Place VALUES (2, N'London'); INSERT INTO " & DATA & ".dbo.Place VALUES (3, N'Paris')")
        ' The suggestion and noise-word counts checked later are read from this repository.
        UseRepository("SuggestionsTestsRepo")

        ' Collect, use in a new search (closed with No), remove all.
        titles = OnUi(Sub()
                          ' Kept for the second OnUi, which runs on a new thread and would
                          ' otherwise reach that thread's own default frmMain.
                          main = SQLLocator.My.MyProject.Forms.frmMain
                          CallHandler(main, "mnuSearchSuggestions_Click")
                          Dim sugg As frmSearchSuggestions = SQLLocator.My.MyProject.Forms.frmSearchSuggestions
                          ' Waits for Timer1 to stop before the database is picked.
                          PumpUntil(Function() Not sugg.Timer1.Enabled)
                          sugg.lstAvailable.SelectedItem = DATA
                          CallHandler(sugg, "btnAddSingle_Click")
                          CallHandler(sugg, "btnStart_Click")
                          ' done is set by the answer function below when the "Completed
                          ' Successfully" dialog shows; PumpUntil's DoEvents lets the answering
                          ' timer tick meanwhile.
                          PumpUntil(Function() done)
                          ' Only 10 seconds here, because collection has already finished by this
                          ' point.
                          PumpUntil(Function() Not sugg.Timer1.Enabled AndAlso sugg.grdCollectedDatabases.Rows.Count > 0, 10)
                          shown.Add(sugg.txtGeneratedSuggestions.Text)
                          ' Appending "" turns an empty cell (Nothing) into a string, so it can go
                          ' into the list.
                          shown.Add(sugg.grdCollectedDatabases.Rows(0).Cells(0).Value & "")

                          CallHandler(main, "mnuNewSearch_Click")
                          Dim def As FrmSearchDefinition = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          def.rdoSearchText.Checked = True
                          def.txtText.Text = "smi"
                          ' Smithfield is the only place name starting with "smi", so it is the
                          ' only suggestion expected.
                          shown.Add(String.Join(",", def.lstSuggestions.Items.Cast(Of Object)))
                          ' Closing the unsaved definition brings up "Save Definitions", which the
                          ' answer function declines with No.
                          def.Close()

                          ' The "Warning" this raises has no special answer, so OnUi clicks its
                          ' Yes, else OK.
                          CallHandler(sugg, "btnDelete_Click")
                          PumpUntil(Function() Not sugg.Timer1.Enabled)
                          shown.Add(sugg.txtGeneratedSuggestions.Text)
                          ' The integer row count is added as the string "0".
                          shown.Add(sugg.grdCollectedDatabases.Rows.Count)
                          sugg.Close()
                      End Sub,
                      Function(frm)
                          If frm.Text = "Completed Successfully" Then done = True
                          If frm.Text <> "Save Definitions" Then Return False
                          Click(FindButton(frm, "No"))
                          Return True
                      End Function)
        Assert.Equal({"3", DATA, "Smithfield", "0", "0"}, shown.ToArray())
        Assert.Equal({"Completed Successfully", "Save Definitions", "Warning"}, titles.ToArray())
        ' The removal must also empty the repository's Suggestion table, not just the form.
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM SuggestionsTestsRepo.SQLLocator.Suggestion"))

        ' Options: 5 suggestions, no views, one connection; then the noise word "the".
        shown.Clear()
        titles = OnUi(Sub()
                          CallHandler(main, "mnuOptions_Click")
                          Dim prefs As frmSetupPreferences = SQLLocator.My.MyProject.Forms.frmSetupPreferences
                          prefs.numMaxQuerySuggestionsToDisplay.Value = 5
                          prefs.chkIncludeViews.Checked = False
                          prefs.chkUseMultipleThread.Checked = False
                          CallHandler(prefs, "btnSaveSearchPreferences_Click")
                          prefs.Close()

                          ' Reads the settings back from the registry before Options opens again,
                          ' so the reopened form shows the stored values.
                          gReadSettingsFromRegistry()
                          CallHandler(main, "mnuOptions_Click")
                          prefs = SQLLocator.My.MyProject.Forms.frmSetupPreferences
                          ' 5, False and False become "5", "False" and "False" in the list.
                          shown.AddRange(New String() {prefs.numMaxQuerySuggestionsToDisplay.Value, prefs.chkIncludeViews.Checked, prefs.chkUseMultipleThread.Checked})
                          ' A second save with multiple threads switched on gives the second
                          ' "Setting saved" and the registry value checked at the end.
                          prefs.chkUseMultipleThread.Checked = True
                          CallHandler(prefs, "btnSaveSearchPreferences_Click")
                          ' Calls the tab's Enter handler as switching to the tab would, before
                          ' the noise word is added.
                          CallHandler(prefs, "tabNoiseWordsAndEndings_Enter")
                          CallHandler(prefs, "btnAddNoiseWord_Click")
                          prefs.chkValidateNoiseWords.Checked = True
                          shown.Add(NoiseWordListed(prefs, "the"))

                          CallHandler(main, "mnuNewSearch_Click")
                          Dim def As FrmSearchDefinition = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                          shown.Add(def.chkIncludeViews.Checked)
                          shown.Add(def.GetType().GetField("strMaxQuerySuggestionsToDisplay", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(def))
                          CallHandler(def, "btnEditDatabases_Click")
                          def.rdoSearchText.Checked = True
                          def.txtText.Text = "the"
                          ' With noise-word validation on, a search for "the" alone is refused
                          ' with "Search Criteria Warning", which OnUi answers by default.
                          CallHandler(def, "btnSearch_Click")
                          def.Close()

                          For Each row As DataGridViewRow In prefs.grdNoiseWords.Rows
                              ' Leaves only the "the" row selected, so the delete removes no other
                              ' noise word.
                              row.Selected = row.Cells(0).Value = "the"
                          Next
                          ' The "Delete Noise (Stop) Words" confirmation is answered with Yes by
                          ' OnUi's default.
                          CallHandler(prefs, "btnDeleteNoiseWord_Click")
                          shown.Add(NoiseWordListed(prefs, "the"))
                          prefs.Close()
                      End Sub,
                      Function(frm)
                          If frm.Text = "Add Noise (Stop) Word" Then
                              frm.Controls.OfType(Of TextBox).First().Text = "the"
                              Click(FindButton(frm, "OK"))
                              Return True
                          End If
                          Dim dbs As frmSelectDatabases = TryCast(frm, frmSelectDatabases)
                          If dbs IsNot Nothing Then
                              dbs.lstAvailable.SelectedItem = DATA
                              Click(dbs.btnAddSingle)
                              Click(dbs.OK_Button)
                              Return True
                          End If
                          If frm.Text <> "Save Definitions" Then Return False
                          Click(FindButton(frm, "No"))
                          Return True
                      End Function)
        ' In order: the reloaded Options values, "the" listed after adding, the search
        ' definition's views box and private suggestion limit, then "the" gone after deleting.
        Assert.Equal({"5", "False", "False", "True", "False", "5", "False"}, shown.ToArray())
        Assert.Equal({"Setting saved", "Setting saved", "Add Noise (Stop) Word", "Select Database(s)", "Search Criteria Warning",
                      "Save Definitions", "Delete Noise (Stop) Words"}, titles.ToArray())
        ' The registry holds the setting as the string "True".
        Assert.Equal("True", Registry.CurrentUser.OpenSubKey("Software\SQLLocator").GetValue("UseMultipleThreads"))
        Assert.Equal(0, Sql("SELECT COUNT(*) FROM SuggestionsTestsRepo.SQLLocator.NoiseWord WHERE NoiseWord = N'the'"))
    End Sub

    ''' <summary>
    ''' True when any row's first cell equals strWord; the cell value is compared late-bound, so a
    ''' matching string counts.
    ''' </summary>
    Private Function NoiseWordListed(ByVal prefs As frmSetupPreferences, ByVal strWord As String) As Boolean
        Return prefs.grdNoiseWords.Rows.Cast(Of DataGridViewRow).Any(Function(row) row.Cells(0).Value = strWord)
    End Function

End Class
