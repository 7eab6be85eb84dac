Option Explicit On

Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    Friend boolNewSearch As Boolean = False
    Dim boolShowSuggestionsButton As Boolean = False
    Dim boolPressedKeyDownInTextBox As Boolean = False

    ''' <summary>
    ''' InitializeComponent creates the WithEvents controls above, so it must run before any code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on every close. It never sets e.Cancel, so the form closes whatever the user answers
    ''' and even if saving fails.
    ''' </summary>
    Private Sub FrmSearchDefinition_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' An error from the check, the save or the delete is caught and logged, and the close
        ' still goes ahead.
        Try

            '----------------------------------
            'Check to see if anything on the form has changed and needs to be saved, boolSomethingOnFormChanged does this
            '----------------------------------
            Call CheckForFormChanges()

            '----------------------------------
            'If something on the form has changed, give the end user a chance to save all changes, allows to
            'cancel out and return.
            '----------------------------------
            If gboolSomethingOnFormChanged = True Then   'If something on the form changed, save it
                ' Only Yes and No are offered. Any answer other than Yes, including closing the
                ' box, takes the delete path.
                intResponse = MsgBox("Save your search definitions? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Save Definitions")
                If intResponse = vbYes Then   'If Yes, then save the changes
                    Call SaveAllFormChanges()
                    ' The main form's saved-searches menu is only enabled here, after a save.
                    frmMain.mnuSavedSearches.Enabled = True
                Else
                    ' The No answer and the unchanged path below both end in DeleteNewSearch, so
                    ' closing without saving always reaches it.
                    Call DeleteNewSearch()  'If No, then delete any details saved to the SEARCHES, DATABASES and TABLES tables
                End If
            Else           'If no changes, delete anything from a new search
                Call DeleteNewSearch()
            End If

        Catch ex As Exception
            ' Inside a Catch, VB fills Err from the caught exception, so Err.Description holds
            ' ex's message.
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, "")
        End Try

    End Sub

End Class
