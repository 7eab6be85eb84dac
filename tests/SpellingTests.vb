Imports System.Windows.Forms
Imports Xunit

Public Class SpellingTests

    ''' <summary>
    ''' Behind the licence check: "recieve happy" in a new search's text, then the Synonym,
    ''' Antonym, and Spelling Suggestions button. The dialog lists receive for recieve, glad for happy
    ''' and an antonym of happy; Add on receive and glad, then Next >, appends them to the search text.
    ''' The same from Replace With New Value appends to the replace value. "the" (spelled right, no
    ''' synonyms) gets the "Suggestions not found" message. The spell check reads no database, so
    ''' the forms are not loaded.
    ''' </summary>
    <Fact>
    Public Sub SuggestAndAppendChosenWords()
        Dim listed As New List(Of String)
        Dim shown As New List(Of String)
        StartAsNewUser()

        Dim titles As List(Of String) =
            OnUi(Sub()
                     Dim def As FrmSearchDefinition = SQLLocator.My.MyProject.Forms.FrmSearchDefinition
                     def.txtText.Text = "recieve happy"
                     CallHandler(def, "btnSpellCheck_Click")
                     shown.Add(def.txtText.Text)
                     Dim rep As frmSetReplaceWith = SQLLocator.My.MyProject.Forms.frmSetReplaceWith
                     rep.txtReplaceText.Text = "recieve happy"
                     CallHandler(rep, "btnSpellCheck_Click")
                     shown.Add(rep.txtReplaceText.Text)
                     def.txtText.Text = "the"
                     CallHandler(def, "btnSpellCheck_Click")
                 End Sub,
                 Function(frm)
                     Dim spell As frmSpellCheckAndSynonyms = TryCast(frm, frmSpellCheckAndSynonyms)
                     If spell Is Nothing Then Return False
                     For Each grd As DataGridView In {spell.grdSpellings, spell.grdSynonyms, spell.grdAntonyms}
                         For Each row As DataGridViewRow In grd.Rows
                             listed.Add(grd.Name & " " & row.Cells(0).Value & " " & row.Cells(1).Value)
                             If row.Cells(1).Value = "receive" Or row.Cells(1).Value = "glad" Then
                                 grd.CurrentCell = row.Cells(1)
                                 Click(If(grd Is spell.grdSpellings, spell.btnSpelling, spell.btnSynonym))
                             End If
                         Next
                     Next
                     Click(spell.btnOK)
                     Return True
                 End Function)

        Assert.Contains("grdSpellings recieve receive", listed)
        Assert.Contains("grdSynonyms happy glad", listed)
        Assert.Contains("grdAntonyms happy unhappy", listed)
        Assert.Equal({"recieve happy receive glad", "recieve happy receive glad"}, shown.ToArray())
        Assert.Equal({"Spelling, Synonym, and Antonym Suggestions", "Spelling, Synonym, and Antonym Suggestions", "Suggestions not found"}, titles.ToArray())
    End Sub

End Class
