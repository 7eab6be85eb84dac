Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSearchDefinition
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form still cleans up its window handle and child
        ' controls even if disposing the component list throws.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer, because
            ' other managed objects may already be finalized by then. The Nothing check covers a
            ' form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs whether disposing is True or False, so the base class always gets its own
            ' cleanup call.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and
    ''' rebinds those handlers if a field is assigned a new control. Friend scope lets any code in
    ''' the same assembly reach the controls.
    ''' </summary>
    Friend WithEvents grpSearchFor As System.Windows.Forms.GroupBox
    Friend WithEvents cboWordSearch As System.Windows.Forms.ComboBox
    Friend WithEvents chkDateFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lblDate2And As System.Windows.Forms.Label
    Friend WithEvents lblNumberAnd As System.Windows.Forms.Label
    Friend WithEvents btnSpecialText As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnEditTables As System.Windows.Forms.Button
    Friend WithEvents radioAllTables As System.Windows.Forms.RadioButton
    Friend WithEvents radioSomeTables As System.Windows.Forms.RadioButton
    Friend WithEvents grpTables As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditDatabases As System.Windows.Forms.Button
    Friend WithEvents grpDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents chkCaseInsensitive As System.Windows.Forms.CheckBox
    Friend WithEvents btnSpellCheck As System.Windows.Forms.Button
    Friend WithEvents lstDatabases As System.Windows.Forms.ListBox
    Friend WithEvents grdTables As System.Windows.Forms.DataGridView
    Friend WithEvents chkIncludeViews As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeTables As System.Windows.Forms.CheckBox
    Friend WithEvents lblTablesCount As System.Windows.Forms.Label
    Friend WithEvents rdoSearchNumbers As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSearchText As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSearchDates As System.Windows.Forms.RadioButton
    Friend WithEvents lblDate1And As System.Windows.Forms.Label
    Friend WithEvents chkSchedule As System.Windows.Forms.CheckBox
    Friend WithEvents pickerScheduleDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickerScheduleTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkMaxSearch As System.Windows.Forms.CheckBox
    Friend WithEvents cmbMaxSearchUnit As System.Windows.Forms.ComboBox
    Friend WithEvents numMaxSearchQuantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents pickFromDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickToDate2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickFromDate2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickToDate1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSuggestions As System.Windows.Forms.Button
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lstSuggestions As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblSearchName As System.Windows.Forms.Label
    Friend WithEvents txtSearchName As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents NumFromNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumToNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnHelp As System.Windows.Forms.Button

#Region "Declarations"

    ''' <summary>
    ''' Used to get the current time, so that it can be inserted into various places
    ''' in the database.
    ''' </summary>
    ''' <remarks></remarks>
    Private dateNow As Date
    ''' <summary>
    ''' Holds the T-SQL commands which search for the selected criteria
    ''' </summary>
    ''' <remarks></remarks>
    Private SQLCommands() As String
    ''' <summary>
    ''' Holds the T-SQL command text
    ''' </summary>
    ''' <remarks></remarks>
    Private QueryString As String
    ''' <summary>
    ''' Used to read data from the SQL server databases
    ''' </summary>
    ''' <remarks></remarks>
    Private DataReader As SqlDataReader
    ''' <summary>
    ''' Used to tell whether or not the user wants to search through all the databases
    ''' or just through the ones he has selected
    ''' </summary>
    ''' <remarks></remarks>
    Private boolAllDatabases As Boolean
    ''' <summary>
    ''' Used to tell whether or not the user wants to search through all the tables
    ''' or just through the ones he has selected
    ''' </summary>
    ''' <remarks></remarks>
    Private boolAllTables As Boolean

    '--- Strings here which hold data about the search
    Private strTypeOfSearch As String
    Private strTypeOfTextSearch As String
    Private strSearchText As String
    ''' <summary>
    ''' The number bounds are kept as text, so they need converting before any numeric comparison or
    ''' range check.
    ''' </summary>
    Private strSearchNumbersFrom As String
    Private strSearchNumbersTo As String
    ''' <summary>
    ''' Until assigned, these Date fields hold Date.MinValue (1 January of year 1), not Nothing. An
    ''' unset range cannot be detected with a Nothing test.
    ''' </summary>
    Private dateSearchDatesFrom As Date
    Private dateSearchDatesTo As Date
    ''' <summary>
    ''' A Boolean field starts as False, so the form begins with no date filter until this is set.
    ''' </summary>
    Private boolFilteredOnDate As Boolean
    ''' <summary>
    ''' These two are Strings despite the date prefix, so a filter date stored here is text and has
    ''' to be parsed before it can be compared as a date.
    ''' </summary>
    Private dateFilteredOnDateFrom As String
    Private dateFilteredOnDateTo As String
    Private strCaseInsensitive As String
    Private boolSearchThroughViews As Boolean
    Private boolSearchThroughTables As Boolean
    Private strSearchName As String

    Private strMaxQuerySuggestionsToDisplay As String

    '''<summary>
    '''This is the definition of the search in a code/language which is for humans and
    '''says enough to be able to re-create that search, complete with scheduling
    '''information.
    '''</summary>
    Public strShortenedSearchDefinition As String

    ' If true, this says that something on the form has been changed by the user.
    ' Therefore it is of significance so that a message connected with the Close
    ' button and form closing can be displayed to the user.
    Private lboolSomethingOnFormChanged As Boolean
    Private intResponse As Integer 'used to record the user's response when
    'being given the opportunity to cancel closing of the form.
    'It can also be used to record the user's response to a message about
    ' unsaved changes.

    Private boolAllowtxtTextEvent As Boolean 'used to stop updating suggestions
    ' if the user is already clicking a suggestion.

#End Region

End Class
