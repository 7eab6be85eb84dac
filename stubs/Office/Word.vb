' Stand-in for Microsoft Word automation (Microsoft.Office.Interop.Word): only the members the
' program's spelling, synonym and antonym lookup calls. Spelling comes from Hunspell
' (WeCantSpell.Hunspell) with Debian's hunspell-en-us dictionary; synonyms and antonyms come from
' Debian's mythes-en-us thesaurus (th_en_US_v2.idx: "word|byte offset" lines; th_en_US_v2.dat:
' a "word|meaning count" line followed by one "(part of speech)|term|term..." line per meaning,
' where a term may carry a mark such as "(similar term)", "(related term)", "(generic term)" or
' "(antonym)").
Imports System.IO
Imports WeCantSpell.Hunspell

Namespace Microsoft.Office.Interop.Word

    Public Class Application
        Private Const DictionaryFile As String = "/usr/share/hunspell/en_US.dic"
        Private Const ThesaurusIndexFile As String = "/usr/share/mythes/th_en_US_v2.idx"
        Private Const ThesaurusDataFile As String = "/usr/share/mythes/th_en_US_v2.dat"

        ' Loaded once per process, on first use.
        Private Shared mWordList As WordList
        Private Shared mThesaurusIndex As Dictionary(Of String, Long)

        ' Empty for a word the dictionary knows, as in Word.
        Public Function GetSpellingSuggestions(ByVal Word As String) As SpellingSuggestions
            If mWordList Is Nothing Then mWordList = WordList.CreateFromFiles(DictionaryFile)
            Dim suggestions As New SpellingSuggestions
            If Not mWordList.Check(Word) Then
                For Each strSuggestion As String In mWordList.Suggest(Word)
                    suggestions.Add(New SpellingSuggestion(strSuggestion))
                Next
            End If
            Return suggestions
        End Function

        ' The thesaurus entry for Word, looked up without regard to case.
        Public ReadOnly Property SynonymInfo(ByVal Word As String) As SynonymInfo
            Get
                If mThesaurusIndex Is Nothing Then
                    Dim index As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
                    ' The first line names the encoding, the second the entry count.
                    For Each strLine As String In File.ReadLines(ThesaurusIndexFile).Skip(2)
                        Dim intBar As Integer = strLine.LastIndexOf("|"c)
                        Dim strEntry As String = strLine.Substring(0, intBar)
                        If Not index.ContainsKey(strEntry) Then index.Add(strEntry, CLng(strLine.Substring(intBar + 1)))
                    Next
                    mThesaurusIndex = index
                End If

                Dim meanings As New List(Of String())
                Dim lngOffset As Long
                If mThesaurusIndex.TryGetValue(Word.Trim, lngOffset) Then
                    Using stream As New FileStream(ThesaurusDataFile, FileMode.Open, FileAccess.Read)
                        stream.Seek(lngOffset, SeekOrigin.Begin)
                        Using reader As New StreamReader(stream, System.Text.Encoding.UTF8)
                            Dim strHeader As String = reader.ReadLine()
                            For intMeaning As Integer = 1 To CInt(strHeader.Substring(strHeader.LastIndexOf("|"c) + 1))
                                meanings.Add(reader.ReadLine().Split("|"c))
                            Next
                        End Using
                    End Using
                End If
                Return New SynonymInfo(meanings)
            End Get
        End Property

        Public Sub Quit()
        End Sub
    End Class

    ' 1-based, as Word's collections are.
    Public Class SpellingSuggestions
        Implements IEnumerable

        Private mItems As New List(Of SpellingSuggestion)

        Friend Sub Add(ByVal suggestion As SpellingSuggestion)
            mItems.Add(suggestion)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As SpellingSuggestion
            Get
                Return mItems(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public Class SpellingSuggestion
        Private mName As String

        Friend Sub New(ByVal strName As String)
            mName = strName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property
    End Class

    ' Each thesaurus meaning is one line of terms. Lists come back as 1-based String arrays in an
    ' Object, as Word returns them.
    Public Class SynonymInfo
        Private mMeanings As List(Of String())

        Friend Sub New(ByVal meanings As List(Of String()))
            mMeanings = meanings
        End Sub

        Public ReadOnly Property Found As Boolean
            Get
                Return mMeanings.Count > 0
            End Get
        End Property

        Public ReadOnly Property MeaningCount As Integer
            Get
                Return mMeanings.Count
            End Get
        End Property

        ' The terms of meaning number Meaning (1 to MeaningCount) other than its antonyms, with any
        ' "(similar term)", "(related term)" or "(generic term)" mark taken off.
        Public ReadOnly Property SynonymList(ByVal Meaning As Object) As Object
            Get
                Return TermList({mMeanings(CInt(Meaning) - 1)}, False)
            End Get
        End Property

        ' The terms marked "(antonym)" in all meanings, without the mark.
        Public ReadOnly Property AntonymList As Object
            Get
                Return TermList(mMeanings, True)
            End Get
        End Property

        ' Element 0 of a meaning line is the part of speech. Each term is listed once.
        Private Shared Function TermList(ByVal meanings As IEnumerable(Of String()), ByVal boolAntonyms As Boolean) As Array
            Dim list As New List(Of String)
            For Each terms As String() In meanings
                For intTerm As Integer = 1 To terms.Length - 1
                    Dim strTerm As String = terms(intTerm)
                    If strTerm.EndsWith(" (antonym)") = boolAntonyms Then
                        If strTerm.EndsWith(" term)") Or boolAntonyms Then strTerm = strTerm.Substring(0, strTerm.LastIndexOf(" ("))
                        If Not list.Contains(strTerm) Then list.Add(strTerm)
                    End If
                Next
            Next
            Dim result As Array = Array.CreateInstance(GetType(String), New Integer() {list.Count}, New Integer() {1})
            For intTerm As Integer = 0 To list.Count - 1
                result.SetValue(list(intTerm), intTerm + 1)
            Next
            Return result
        End Function
    End Class

End Namespace
