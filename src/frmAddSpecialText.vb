' Builds a piece of text from two character lists that are loaded from the repository database,
' and hands the text back through the global gstrSpecialText. Load fills a Unicode grid and a
' special-character grid. The buttons and double-clicks append the chosen entries to
' txtSpecialText, and OK copies that text to the global. The window size is shared with later
' openings through global variables. FormClosing and ResizeControls write those globals, and Load
' reads them back. A caller can set Tag to "DisableSpecialCharacters" before the form loads to
' hide the special-character list.
Option Explicit On
Public Class frmAddSpecialText
    ''' <summary>
    ''' Holds the query text most recently built by either refresh method. Every error handler
    ''' passes it to gLogError, so a failure in zoom or resize logs whichever query ran last.
    ''' </summary>
    Private QueryString As String
    ''' <summary>
    ''' Both refresh methods share this reader, so each one closes it before the next method
    ''' reassigns it.
    ''' </summary>
    Private DataReader As SqlClient.SqlDataReader

    ''' <summary>
    ''' The typed text leaves the form only here. Because Load clears gstrSpecialText, Cancel or
    ''' closing the window leaves the caller with an empty string.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        gstrSpecialText = txtSpecialText.Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A minimized form's Height and Width do not give its normal size, so that branch reads
    ''' RestoreBounds instead. The maximized branch leaves the stored width and height as they were
    ''' and only sets the flag.
    ''' </summary>
    Private Sub frmAddSpecialText_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Store the size of the window so that it remains the same... unless it is maximized
        If Me.WindowState = FormWindowState.Maximized Then
            gboolPreviousWindowMaximized = True
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.RestoreBounds.Height
            glngPreviousWindowWidth = Me.RestoreBounds.Width
        Else
            gboolPreviousWindowMaximized = False
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        End If
    End Sub

    ''' <summary>
    ''' Loads both grids, clears the result, applies the Tag option and then restores the size from
    ''' the previous opening.
    ''' </summary>
    Private Sub frmAddSpecialText_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            ' The Unicode map loads before the special-character list. Both reuse the same
            ' DataReader and QueryString fields, so their order doesn't matter as long as each
            ' finishes before the next starts.
            Call RefreshUnicodeMap()
            Call RefreshSpecialCharacters()
            txtSpecialText.Text = ""
            ' The result is reset on each opening, so a value left from an earlier dialog can't
            ' leak through a Cancel.
            gstrSpecialText = ""

            If Me.Tag = "DisableSpecialCharacters" Then
                grdSpecialCharacters.Visible = False
                btnSpecialCharacters.Visible = False
            End If

            'Resize the window to the previous size
            If gboolPreviousWindowMaximized Then
                Me.WindowState = FormWindowState.Maximized
            Else
                ' A stored size of zero means no earlier window size has been recorded, so the
                ' designer size stays in place.
                If glngPreviousWindowWidth > 0 Then Me.Width = glngPreviousWindowWidth
                If glngPreviousWindowHeight > 0 Then Me.Height = glngPreviousWindowHeight
            End If

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up a read-only, single-row-select grid of three columns and fills it with one row per
    ''' record from the ListSpecialCharacters query.
    ''' </summary>
    Private Sub RefreshSpecialCharacters()
        Try
            Me.Cursor = Cursors.WaitCursor
            With grdSpecialCharacters
                .ColumnCount = 3
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .ColumnHeadersVisible = True
                .RowHeadersVisible = False
                .BackgroundColor = Color.White
                .ForeColor = Color.Black
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .Columns(0).Name = "Available Special Characters"
                .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                .Columns(1).Name = "Character 1 ASCII"
                .Columns(2).Name = "Character 2 ASCII"
                ' The widths are set in proportion to the grid's width at load time. For example,
                ' a 500-pixel grid gives columns of 190, 140 and 140, which leaves 30 pixels
                ' spare.
                .Columns(0).Width = (0.4 * .Width) - 10
                .Columns(1).Width = (0.3 * .Width) - 10
                .Columns(2).Width = (0.3 * .Width) - 10
            End With

            grdSpecialCharacters.Rows.Clear()

            ' When the repository is tempdb, a separate setup script is used. In both cases the
            ' <<QUERYTYPE>> placeholder becomes a Unicode string literal that selects the list to
            ' return.
            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.CharacterMapSetupTempdb, "<<QUERYTYPE>>", "N'ListSpecialCharacters'")
            Else
                QueryString = Replace(My.Resources.CharacterMapSetup, "<<QUERYTYPE>>", "N'ListSpecialCharacters'")
            End If

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows Then
                Do While DataReader.Read()
                    With grdSpecialCharacters.Rows
                        ' Only the first three columns of each record are shown. Column 0 is the
                        ' name that btnSpecialCharacters_Click later wraps into the text.
                        .Add(DataReader(0), DataReader(1), DataReader(2))
                    End With
                Loop
            End If

            ' Closing the reader here frees it before any other query uses the shared field.
            If DataReader.IsClosed = False Then DataReader.Close()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a grid of 50 narrow columns with no headers. Each record from the
    ''' ListUnicodeCharacters query is expected to carry at least 200 columns.
    ''' </summary>
    Private Sub RefreshUnicodeMap()
        Try
            Me.Cursor = Cursors.WaitCursor
            With grdUnicodeMap
                .ColumnCount = 50
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .MultiSelect = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ReadOnly = True
                .ColumnHeadersVisible = False
                .RowHeadersVisible = False
                .BackgroundColor = Color.White
                .ForeColor = Color.Black
            End With

            Dim lngCount As Integer
            ' Fixed 20-pixel columns keep the map compact until a scroll or zoom auto-sizes the
            ' displayed cells.
            For lngCount = 0 To grdUnicodeMap.Columns.Count - 1
                grdUnicodeMap.Columns(lngCount).Width = 20
            Next

            grdUnicodeMap.Rows.Clear()

            If gstrRepositoryDatabaseName = "tempdb" Then
                QueryString = Replace(My.Resources.CharacterMapSetupTempdb, "<<QUERYTYPE>>", "N'ListUnicodeCharacters'")
            Else
                QueryString = Replace(My.Resources.CharacterMapSetup, "<<QUERYTYPE>>", "N'ListUnicodeCharacters'")
            End If

            DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)
            If DataReader.HasRows Then
                Do While DataReader.Read()
                    With grdUnicodeMap.Rows
                        ' Each record becomes four grid rows of 50 cells each. For example, record
                        ' column 137 lands in the third row added for that record, at cell 37.
                        .Add(DataReader(0), DataReader(1), DataReader(2), DataReader(3), DataReader(4), DataReader(5), DataReader(6), DataReader(7), DataReader(8), DataReader(9), _
                             DataReader(10), DataReader(11), DataReader(12), DataReader(13), DataReader(14), DataReader(15), DataReader(16), DataReader(17), DataReader(18), DataReader(19), _
                             DataReader(20), DataReader(21), DataReader(22), DataReader(23), DataReader(24), DataReader(25), DataReader(26), DataReader(27), DataReader(28), DataReader(29), _
                             DataReader(30), DataReader(31), DataReader(32), DataReader(33), DataReader(34), DataReader(35), DataReader(36), DataReader(37), DataReader(38), DataReader(39), _
                             DataReader(40), DataReader(41), DataReader(42), DataReader(43), DataReader(44), DataReader(45), DataReader(46), DataReader(47), DataReader(48), DataReader(49))
                        .Add(DataReader(50), DataReader(51), DataReader(52), DataReader(53), DataReader(54), DataReader(55), DataReader(56), DataReader(57), DataReader(58), DataReader(59), _
                             DataReader(60), DataReader(61), DataReader(62), DataReader(63), DataReader(64), DataReader(65), DataReader(66), DataReader(67), DataReader(68), DataReader(69), _
                             DataReader(70), DataReader(71), DataReader(72), DataReader(73), DataReader(74), DataReader(75), DataReader(76), DataReader(77), DataReader(78), DataReader(79), _
                             DataReader(80), DataReader(81), DataReader(82), DataReader(83), DataReader(84), DataReader(85), DataReader(86), DataReader(87), DataReader(88), DataReader(89), _
                             DataReader(90), DataReader(91), DataReader(92), DataReader(93), DataReader(94), DataReader(95), DataReader(96), DataReader(97), DataReader(98), DataReader(99))
                        .Add(DataReader(100), DataReader(101), DataReader(102), DataReader(103), DataReader(104), DataReader(105), DataReader(106), DataReader(107), DataReader(108), DataReader(109), _
                             DataReader(110), DataReader(111), DataReader(112), DataReader(113), DataReader(114), DataReader(115), DataReader(116), DataReader(117), DataReader(118), DataReader(119), _
                             DataReader(120), DataReader(121), DataReader(122), DataReader(123), DataReader(124), DataReader(125), DataReader(126), DataReader(127), DataReader(128), DataReader(129), _
                             DataReader(130), DataReader(131), DataReader(132), DataReader(133), DataReader(134), DataReader(135), DataReader(136), DataReader(137), DataReader(138), DataReader(139), _
                             DataReader(140), DataReader(141), DataReader(142), DataReader(143), DataReader(144), DataReader(145), DataReader(146), DataReader(147), DataReader(148), DataReader(149))
                        .Add(DataReader(150), DataReader(151), DataReader(152), DataReader(153), DataReader(154), DataReader(155), DataReader(156), DataReader(157), DataReader(158), DataReader(159), _
                             DataReader(160), DataReader(161), DataReader(162), DataReader(163), DataReader(164), DataReader(165), DataReader(166), DataReader(167), DataReader(168), DataReader(169), _
                             DataReader(170), DataReader(171), DataReader(172), DataReader(173), DataReader(174), DataReader(175), DataReader(176), DataReader(177), DataReader(178), DataReader(179), _
                             DataReader(180), DataReader(181), DataReader(182), DataReader(183), DataReader(184), DataReader(185), DataReader(186), DataReader(187), DataReader(188), DataReader(189), _
                             DataReader(190), DataReader(191), DataReader(192), DataReader(193), DataReader(194), DataReader(195), DataReader(196), DataReader(197), DataReader(198), DataReader(199))
                    End With
                Loop
            End If

            ' Unlike the special-character refresh, this close has no IsClosed check.
            DataReader.Close()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The double-click goes through the button's click so that both ways of choosing use the same
    ''' append logic.
    ''' </summary>
    Private Sub grdUnicodeMap_DoubleClick(sender As Object, e As System.EventArgs) Handles grdUnicodeMap.DoubleClick
        btnUnicodeCharacters.PerformClick()
    End Sub

    Private Sub grdSpecialCharacters_DoubleClick(sender As Object, e As System.EventArgs) Handles grdSpecialCharacters.DoubleClick
        btnSpecialCharacters.PerformClick()
    End Sub

    Private Sub btnSpecialCharacters_Click(sender As Object, e As System.EventArgs) Handles btnSpecialCharacters.Click
        If grdSpecialCharacters.SelectedRows.Count > 0 Then
            ' The chosen name is wrapped in the |{ }| markers, so a name X adds "|{X}|" to
            ' whatever is already typed. The help text explains that these markers are how special
            ' characters are identified.
            txtSpecialText.Text = txtSpecialText.Text & "|{" & grdSpecialCharacters.SelectedRows(0).Cells(0).Value.ToString & "}|"
        End If
    End Sub

    Private Sub btnUnicodeCharacters_Click(sender As Object, e As System.EventArgs) Handles btnUnicodeCharacters.Click
        If grdUnicodeMap.SelectedCells.Count > 0 Then
            ' Only the first selected cell is used. Its raw value is appended without markers,
            ' unlike the special-character path.
            txtSpecialText.Text = txtSpecialText.Text & grdUnicodeMap.SelectedCells(0).Value
        End If
    End Sub

    ''' <summary>
    ''' Only the cells on screen are measured, so each scroll re-fits the rows and columns that have
    ''' just come into view.
    ''' </summary>
    Private Sub grdUnicodeMap_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles grdUnicodeMap.Scroll
        grdUnicodeMap.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        grdUnicodeMap.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
    End Sub

    ''' <summary>
    ''' Shrinks both grids by 2 points each time. A size that would reach 1 or less is not applied,
    ''' so a 3-point font stays at 3. The text box font never changes.
    ''' </summary>
    Private Sub btnZoomOut_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomOut.Click
        Try
            Dim decFontSize As Decimal = grdUnicodeMap.Font.Size
            decFontSize = decFontSize - 2.0
            If decFontSize > 1 Then
                grdUnicodeMap.Font = New Font(grdUnicodeMap.Font.FontFamily, decFontSize, FontStyle.Regular)
                grdUnicodeMap.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                grdUnicodeMap.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            End If

            ' Only the columns of the special-character grid are re-fitted, because its rows are
            ' not auto-sized here or in the scroll handler.
            decFontSize = grdSpecialCharacters.Font.Size
            decFontSize = decFontSize - 2.0
            If decFontSize > 1 Then
                grdSpecialCharacters.Font = New Font(grdSpecialCharacters.Font.FontFamily, decFontSize, FontStyle.Regular)
                grdSpecialCharacters.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            End If

        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' Grows both grids by 2 points, stopping below 200. For example, 197 becomes 199, but 198
    ''' stays at 198 because 200 fails the test.
    ''' </summary>
    Private Sub btnZoomIn_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomIn.Click
        Try
            Dim decFontSize As Decimal = grdUnicodeMap.Font.Size
            decFontSize = decFontSize + 2.0
            If decFontSize < 200 Then
                grdUnicodeMap.Font = New Font(grdUnicodeMap.Font.FontFamily, decFontSize, FontStyle.Regular)
                grdUnicodeMap.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                grdUnicodeMap.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
            End If

            decFontSize = grdSpecialCharacters.Font.Size
            decFontSize = decFontSize + 2.0
            If decFontSize < 200 Then
                grdSpecialCharacters.Font = New Font(grdSpecialCharacters.Font.FontFamily, decFontSize, FontStyle.Regular)
                grdSpecialCharacters.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            End If

        Catch ex As System.Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub
    ''' <summary>
    ''' Lays the controls out to fill the form. Widths and heights change only once the form is
    ''' wider or taller than 130 pixels.
    ''' </summary>
    Private Sub ResizeControls()
        Try
            If Me.Width - 30 > 100 Then
                ' The special grid leaves room for its button plus a 40-pixel margin. For example,
                ' an 800-pixel form with a 100-pixel button gives a 630-pixel grid, a 770-pixel
                ' Unicode map, and a button placed 20 pixels right of the grid.
                grdSpecialCharacters.Width = Me.Width - 30 - btnSpecialCharacters.Width - 40
                grdUnicodeMap.Width = Me.Width - 30
                btnSpecialCharacters.Left = grdSpecialCharacters.Left + grdSpecialCharacters.Width + 20
                btnUnicodeCharacters.Left = btnSpecialCharacters.Left
            End If
            If Me.Height - 30 > 100 Then
                ' After the text box, both labels and 150 pixels of margin are taken away, the
                ' remaining height is split 25/75. For example, a 710-pixel form with a 100-pixel
                ' text box and two 20-pixel labels leaves 420 pixels, giving grids of 105 and 315
                ' pixels.
                grdSpecialCharacters.Height = (Me.Height - txtSpecialText.Height - lblSelectedText.Height - lblUnicodeMap.Height - 150) * 0.25
                grdUnicodeMap.Height = (Me.Height - txtSpecialText.Height - lblSelectedText.Height - lblUnicodeMap.Height - 150) * 0.75

                ' The controls are stacked top to bottom from the special grid's position, so each
                ' Top depends on the control placed just before it.
                btnSpecialCharacters.Top = grdSpecialCharacters.Top
                btnUnicodeCharacters.Top = btnSpecialCharacters.Top + btnSpecialCharacters.Height + 10
                lblUnicodeMap.Top = grdSpecialCharacters.Top + grdSpecialCharacters.Height + 10
                grdUnicodeMap.Top = lblUnicodeMap.Top + lblUnicodeMap.Height + 3
                lblSelectedText.Top = grdUnicodeMap.Top + grdUnicodeMap.Height + 10
                txtSpecialText.Top = lblSelectedText.Top + lblSelectedText.Height + 3
            End If

            ' The size is recorded on every layout pass as well as on closing, so the globals
            ' follow the window even if closing never reaches FormClosing's branches.
            glngPreviousWindowHeight = Me.Height
            glngPreviousWindowWidth = Me.Width
        Catch ex As Exception
            MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
            Call gLogError(Me.Name, QueryString)
        End Try
    End Sub

    ''' <summary>
    ''' This also fires when Load applies the stored width and height, so the layout is recomputed
    ''' for the restored size.
    ''' </summary>
    Private Sub frmAddSpecialText_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        Call ResizeControls()
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        MsgBox("You can search for special (undisplayable) characters and international unicode characters.  You can also replace your search results with these characters." & vbNewLine & vbNewLine & "The |{ }|, wrapped around your selected special characters are needed to identify the special characters.", MsgBoxStyle.Information, "Help")
    End Sub
End Class
