Partial Public Class frmSelectTables
  Inherits System.Windows.Forms.Form

#Region "Events"
  ''' <summary>
  ''' Replaces the project's saved table list with the rows in grdSelected. The delete runs first
  ''' and then one statement per batch of up to fifty rows. Each batch statement comes from a
  ''' resource template with numbered placeholders that are all filled by text replacement. The
  ''' dialog then closes with OK only when every step succeeded.
  ''' </summary>
  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

    ' lngCounter holds the grid index of the first row in the current batch. The For loop reads
    ' its end value, Rows.Count - 1, once when the loop starts and moves lngCounter in steps of
    ' 50. With 120 rows it takes the values 0, 50 and 100 and then stops, because the next value,
    ' 150, is past the end value of 119.
    Dim lngCounter As Integer
    ' lngCounter2 holds the grid index of the row that feeds the slot being filled. Within a batch
    ' it runs from lngCounter up to lngCounter + 49, one step per slot. It is reset at the top of
    ' each batch rather than carried over, so a batch never depends on where the previous one
    ' stopped.
    Dim lngCounter2 As Integer

    ' The Finally block below restores the default cursor on every path out of this block,
    ' including the Exit Sub in the Catch. The wait cursor set next therefore cannot stay on the
    ' form after an error.
    Try

      ' This is set before any query runs, so it stays True even when the delete or an insert
      ' fails below.
      gboolSomethingOnFormChanged = True

      'Set the hourglass cursor
      Me.Cursor = Cursors.WaitCursor

      'Delete the existing values for the project ID
      If gstrRepositoryDatabaseName = "tempdb" Then
        ' The tempdb repository has its own template. This choice must match the one made for the
        ' insert template, or the delete and the inserts would work against different templates.
        QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaintTempdb, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
      Else
        ' For any other repository name the standard maintenance template is used. The replacement
        ' text N'DeleteByProjectID' already carries its own N'...' quotes, so the template's
        ' <<QUERYTYPE>> placeholder has to stand where a complete literal belongs.
        QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableMaint, "<<QUERYTYPE>>", "N'DeleteByProjectID'")
      End If
      ' The project ID is substituted after the query type. Every placeholder must be replaced
      ' before execution, because any placeholder text left behind would reach the server as part
      ' of the SQL.
      QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

      ' The delete always runs first, even when grdSelected is empty. Confirming with no rows
      ' therefore leaves the project with no saved tables.
      DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

      'Close the data reader
      If Not DataReader.IsClosed Then DataReader.Close()

      'Now do inserts
      If grdSelected.Rows.Count > 0 Then

        'Loop through the grid and add the rows
        For lngCounter = 0 To grdSelected.Rows.Count - 1 Step 50

          ' This is evaluated for every batch, but it tests the same global as the delete step. It
          ' picks the template that holds placeholder slots 0 to 49 for each column.
          If gstrRepositoryDatabaseName = "tempdb" Then
            ' The template is reloaded from the resource on each pass. The previous batch's
            ' QueryString has no placeholders left, so it cannot be reused.
            QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableAddTempdb, "<<QUERYTYPE>>", "N'AddTable'")
          Else
            ' Outside tempdb the standard add template is used. The query type here is N'AddTable'
            ' rather than the delete's N'DeleteByProjectID'. As with the delete, the statement
            ' gets its query type first and its project ID second.
            QueryString = Replace(My.Resources.ProjectDatabaseSpecifiedTableAdd, "<<QUERYTYPE>>", "N'AddTable'")
          End If
          ' The project ID is inserted as its raw text. It gets none of the N'...' wrapping or
          ' quote doubling applied to the grid cells, so the template alone decides how it is
          ' delimited. The same value goes into the delete and into every batch, so all inserted
          ' rows belong to the project that the delete targeted.
          QueryString = Replace(QueryString, "<<PROJECTID>>", gstrProjectID)

          ' lngCounter2 starts each batch at the batch's first row and is advanced once per slot.
          ' Slot n of a batch reads row lngCounter + n. For example, in the batch starting at 50,
          ' slot 7 reads row 57.
          lngCounter2 = lngCounter
          ' Only the last batch can run past the end of the grid. With 120 rows the batches start
          ' at 0, 50 and 100. The third batch fills slots 0-19 from rows 100-119, and slots 20-49
          ' take the NULL branch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            ' The column order used in every slot is cell 1 database name, cell 0 object ID, cell
            ' 2 object type, cell 3 owner name and cell 4 table name. Doubling each single quote
            ' keeps a name such as O'Brien inside its N'...' literal, which then reads
            ' N'O''Brien'.
            QueryString = Replace(QueryString, "<<DATABASENAME0>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            ' lngCounter and lngCounter2 are equal at this point, so this reads the same row as
            ' the other slot-0 lines. The object ID goes in without quotes, so the cell's text
            ' must already be a valid SQL literal, such as 12345.
            QueryString = Replace(QueryString, "<<OBJECTID0>>", CStr(grdSelected.Rows.Item(lngCounter).Cells(0).Value))
            ' Object type comes from cell 2 and is wrapped and quote-doubled the same way as the
            ' database name. The doubling runs on the raw cell text before N' and ' are added.
            ' Done the other way round, the delimiters themselves would be doubled, and abc would
            ' become N''abc'' instead of N'abc'.
            QueryString = Replace(QueryString, "<<OBJECTTYPE0>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            ' Owner name comes from cell 3, so an owner of dbo produces N'dbo'. Replace changes
            ' every occurrence, not only the first, so an owner text with two apostrophes has both
            ' of them doubled.
            QueryString = Replace(QueryString, "<<OWNERNAME0>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            ' Table name comes from cell 4, and with it all five slot-0 placeholders have been
            ' replaced. The remaining 49 slots are filled in increasing order, but that order does
            ' not change the final text because each placeholder name is distinct.
            QueryString = Replace(QueryString, "<<TABLENAME0>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' An unused slot gets NULL for all five columns. This removes its placeholders so that
            ' no placeholder text is left in the statement.
            QueryString = Replace(QueryString, "<<DATABASENAME0>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID0>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE0>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME0>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME0>>", "NULL")
          End If

          ' Each block from here on repeats the slot-0 pattern for the next placeholder number. It
          ' advances lngCounter2 by one first, so the slot number and the row offset from
          ' lngCounter stay equal.
          lngCounter2 = lngCounter2 + 1
          ' The bound is tested again for every slot because the last batch can end anywhere. With
          ' a one-row grid, lngCounter2 is now 1, which is greater than the last index 0. Slots 1
          ' to 49 therefore all take the NULL branch, and the single batch carries one real row.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            ' A cell holding DBNull makes CStr throw here or in any other slot. That abandons the
            ' current batch and goes to the Catch, so this batch and all later ones are not sent.
            QueryString = Replace(QueryString, "<<DATABASENAME1>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            ' Here and in all later slots, the object ID reads the row at lngCounter2. Slot 0 is
            ' the one block that reads it through lngCounter, and there the two give the same row.
            QueryString = Replace(QueryString, "<<OBJECTID1>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE1>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME1>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME1>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' The NULL branch replaces exactly the same five placeholder names as the filled
            ' branch. A column added to the template would need a Replace in both branches of all
            ' 50 slots. Otherwise its placeholder text would survive into the SQL on whichever
            ' branch lacked it.
            QueryString = Replace(QueryString, "<<DATABASENAME1>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID1>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE1>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME1>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME1>>", "NULL")
          End If

          ' After this increment lngCounter2 equals lngCounter + 2. In the second batch of any
          ' grid that is row 52, which is read only if the grid has at least 53 rows.
          lngCounter2 = lngCounter2 + 1
          ' A two-row grid reaches its end here. lngCounter2 is 2 and the last index is 1, so slot
          ' 2 and every slot after it become NULL, while slots 0 and 1 hold rows 0 and 1.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            ' Placeholder names are matched whole, closing >> included. That keeps
            ' <<DATABASENAME2>> from matching inside <<DATABASENAME20>>, where the 2 is followed
            ' by 0 rather than >. Filling slot 2 therefore leaves slots 20 to 29 untouched.
            QueryString = Replace(QueryString, "<<DATABASENAME2>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID2>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE2>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME2>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME2>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' NULL is inserted as the bare SQL keyword. A filled slot always gets a quoted literal
            ' instead, so a cell whose text is the word NULL becomes the string N'NULL', not a SQL
            ' NULL.
            QueryString = Replace(QueryString, "<<DATABASENAME2>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID2>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE2>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME2>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME2>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' In the batch starting at 50 this slot reads row 53. In the batch starting at 100 it
          ' reads row 103, which exists only when the grid has at least 104 rows.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME3>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            ' Each Replace scans and rebuilds the whole statement. A batch runs two Replace calls
            ' for the query type and project ID and 250 for the slots, 252 in all, whether its
            ' slots are filled or NULL.
            QueryString = Replace(QueryString, "<<OBJECTID3>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE3>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME3>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME3>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' A grid of three rows lands here, because index 3 exceeds the last index 2, so slot 3
            ' gets five NULLs. When a batch has NULL slots, they form one unbroken run at its end.
            ' Once lngCounter2 passes the last row it only grows, so no filled slot follows a NULL
            ' one.
            QueryString = Replace(QueryString, "<<DATABASENAME3>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID3>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE3>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME3>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME3>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' The test lngCounter2 <= Rows.Count - 1 is the same as lngCounter2 < Rows.Count. It
          ' reads Rows.Count again on each test rather than using a saved value. That gives the
          ' same answer as long as the grid is not changed while the handler runs.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME4>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID4>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE4>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME4>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME4>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' Slot 4 is NULL in the final batch whenever that batch holds four rows or fewer. For
            ' example, a grid of 104 rows has a last batch carrying rows 100 to 103 in slots 0 to
            ' 3.
            QueryString = Replace(QueryString, "<<DATABASENAME4>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID4>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE4>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME4>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME4>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 5 reads row lngCounter + 5. For a grid of 56 rows, the second batch fills slots 0
          ' to 5 from rows 50 to 55, and this is the last filled slot of that batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME5>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID5>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE5>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME5>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME5>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' The number of NULL slots over a whole run is 50 times the number of batches, minus
            ' the row count. For 56 rows that is 100 - 56 = 44. All of them fall in the second
            ' batch, starting with slot 6.
            QueryString = Replace(QueryString, "<<DATABASENAME5>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID5>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE5>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME5>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME5>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 6 of the first batch reads row 6, of the second batch row 56, and of the third
          ' batch row 106. The rule that the row equals the batch start plus the slot number holds
          ' for every block.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME6>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID6>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE6>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME6>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME6>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME6>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID6>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE6>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME6>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME6>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid of exactly seven rows fills slots 0 to 6 and reaches the NULL branch for the
          ' first time here, at slot 7.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME7>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID7>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE7>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME7>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME7>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME7>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID7>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE7>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME7>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME7>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For a grid of 158 rows, the fourth batch starts at 150. Slot 8 would read row 158,
          ' which does not exist because the last index is 157, so slots 8 to 49 of that batch are
          ' NULL.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME8>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID8>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE8>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME8>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME8>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME8>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID8>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE8>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME8>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME8>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 9 is the last slot with a single-digit number. A grid of 10 rows fills slots 0 to
          ' 9 here and leaves 40 NULL slots, 10 to 49.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME9>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID9>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE9>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME9>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME9>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' For a nine-row grid this is the first NULL slot. The five NULLs here are followed by
            ' NULLs in slots 10 to 49, giving 41 NULL slots in the only batch.
            QueryString = Replace(QueryString, "<<DATABASENAME9>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID9>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE9>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME9>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME9>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            ' Slot 10 is the eleventh row of the batch. With 120 rows, the batch at 100 fills it
            ' from row 110, while the batch at 0 uses row 10.
            QueryString = Replace(QueryString, "<<DATABASENAME10>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID10>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE10>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME10>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME10>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME10>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID10>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE10>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME10>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME10>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 11 in the batch at 200 reads row 211, which needs a grid of at least 212 rows.
          ' Such a grid runs five batches, at 0, 50, 100, 150 and 200.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME11>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID11>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE11>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME11>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME11>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME11>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID11>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE11>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME11>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME11>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 12 of the batch at 150 is row 162. Since 162 Mod 50 is 12, this matches the slot
          ' number, as the row-to-slot rule requires.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME12>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID12>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE12>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME12>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME12>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME12>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID12>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE12>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME12>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME12>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For a grid of 63 rows, the second batch covers rows 50 to 62 in slots 0 to 12. Slot 13
          ' is therefore the first NULL slot there, and 37 NULL slots remain in that batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME13>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID13>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE13>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME13>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME13>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME13>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID13>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE13>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME13>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME13>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid with exactly 100 rows runs two batches, at 0 and 50. This slot holds row 14 and
          ' then row 64, and no batch in that run takes any NULL branch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME14>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID14>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE14>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME14>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME14>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME14>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID14>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE14>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME14>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME14>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' With 115 rows, the batch at 100 fills slots 0 to 14 from rows 100 to 114. It reaches
          ' its first NULL slot here at 15, leaving 35 NULL slots.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME15>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID15>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE15>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME15>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME15>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME15>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID15>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE15>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME15>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME15>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Batches never overlap, so each row index from 0 to Rows.Count - 1 is placed in exactly
          ' one slot of exactly one batch. Row r goes to the batch starting at r - (r Mod 50), in
          ' slot r Mod 50. Slot 16 of the first batch is row 16.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME16>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID16>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE16>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME16>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME16>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME16>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID16>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE16>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME16>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME16>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Row 217 lands here in the batch at 200, because 217 Mod 50 is 17 and 217 - 17 is 200.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME17>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID17>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE17>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME17>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME17>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME17>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID17>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE17>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME17>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME17>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Rows are sent in grid order. Slot 18 of one batch always comes from a lower index than
          ' slot 18 of any later batch. All slots of a batch are filled and executed before the
          ' next batch is built.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME18>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID18>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE18>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME18>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME18>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME18>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID18>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE18>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME18>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME18>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid of 19 rows fills slots 0 to 18 and gets its first NULL here, leaving 31 NULL
          ' slots. Nineteen rows and 119 rows both end their last batch at slot 18.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME19>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID19>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE19>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME19>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME19>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME19>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID19>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE19>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME19>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME19>>", "NULL")
          End If

          ' Slot 20 is the first unused slot in the last batch of a 120-row grid, because rows
          ' 100-119 use only slots 0-19.
          lngCounter2 = lngCounter2 + 1
          ' Slot 20 reads row lngCounter + 20, because 20 increments have run since lngCounter2
          ' was set to lngCounter. The counter changes only through these increments, never
          ' through the grid reads.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME20>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID20>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE20>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME20>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME20>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME20>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID20>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE20>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME20>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME20>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' In the batch at 50 this is row 71. The templates chosen by the tempdb test at the top
          ' of the loop get identical replacements from here on. That test only decides which
          ' resource text is filled.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME21>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID21>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE21>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME21>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME21>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME21>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID21>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE21>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME21>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME21>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For a grid of 222 rows, the batch at 200 covers rows 200 to 221 in slots 0 to 21. Slot
          ' 22 is its first NULL slot, and the run sends five insert statements.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME22>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID22>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE22>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME22>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME22>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME22>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID22>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE22>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME22>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME22>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 23 in the third batch is row 123. The rows read by a batch are always consecutive
          ' grid indices, so each batch covers one contiguous range of the grid.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME23>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID23>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE23>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME23>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME23>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME23>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID23>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE23>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME23>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME23>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 24 is the last slot of the first half. A 25-row grid fills slots 0 to 24 and
          ' leaves exactly 25 NULL slots, 25 to 49, in its only batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME24>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID24>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE24>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME24>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME24>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME24>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID24>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE24>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME24>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME24>>", "NULL")
          End If

          ' Slot 25 marks the midpoint of the batch. A grid of 75 rows fills it from row 25 in the
          ' first batch and with NULL in the second batch, which covers rows 50-74 only.
          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME25>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID25>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE25>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME25>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME25>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME25>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID25>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE25>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME25>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME25>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For 176 rows, the fourth batch starts at 150 and covers rows 150 to 175 in slots 0 to
          ' 25. This slot and the 23 after it are NULL there.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME26>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID26>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE26>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME26>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME26>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME26>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID26>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE26>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME26>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME26>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME27>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID27>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE27>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME27>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME27>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME27>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID27>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE27>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME27>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME27>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Rows 28, 78, 128 and so on each land in slot 28, one per batch. A grid needs at least
          ' 29 rows for the first batch to fill this slot.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME28>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID28>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE28>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME28>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME28>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME28>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID28>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE28>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME28>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME28>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME29>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID29>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE29>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME29>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME29>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME29>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID29>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE29>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME29>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME29>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid of 30 rows ends here. Index 30 is past the last index 29, so slots 30 to 49,
          ' twenty in all, are NULL in the single batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME30>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID30>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE30>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME30>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME30>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME30>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID30>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE30>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME30>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME30>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME31>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID31>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE31>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME31>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME31>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME31>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID31>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE31>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME31>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME31>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME32>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID32>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE32>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME32>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME32>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME32>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID32>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE32>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME32>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME32>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For a grid of 233 rows, the five batches start at 0, 50, 100, 150 and 200. The last
          ' one fills slots 0 to 32 from rows 200 to 232 and takes the NULL branch from this slot
          ' on, giving 17 NULL slots.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME33>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID33>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE33>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME33>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME33>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME33>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID33>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE33>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME33>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME33>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Even in a batch that is mostly NULL, each of these Replace calls still runs on the
          ' full statement, and only the inserted text differs. A one-row grid therefore costs the
          ' same number of Replace calls as a 50-row grid.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME34>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID34>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE34>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME34>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME34>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME34>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID34>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE34>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME34>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME34>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 35 in the batch at 50 is row 85. The grid must have at least 86 rows for this
          ' block to take the filled branch in the second batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME35>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID35>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE35>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME35>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME35>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME35>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID35>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE35>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME35>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME35>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME36>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID36>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE36>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME36>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME36>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME36>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID36>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE36>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME36>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME36>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid of 37 rows is filled through slot 36 and meets its first NULL here. A grid of
          ' 137 rows ends the same way in the batch at 100.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME37>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID37>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE37>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME37>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME37>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME37>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID37>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE37>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME37>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME37>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Thirty-eight rows fill slots 0 to 37. With 88 rows, the second batch does the same
          ' from rows 50 to 87, and slot 38 onward is NULL there.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME38>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID38>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE38>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME38>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME38>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME38>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID38>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE38>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME38>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME38>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME39>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID39>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE39>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME39>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME39>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME39>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID39>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE39>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME39>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME39>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 40 reads row lngCounter + 40. For the batch at 150 that is row 190, which is
          ' present only in grids of 191 rows or more.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME40>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID40>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE40>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME40>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME40>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME40>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID40>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE40>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME40>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME40>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' The batch at 0 reaches row 41 here. Across a run, the total number of filled slots
          ' equals Rows.Count, because every row index maps to one slot and every slot beyond the
          ' last row takes the NULL branch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME41>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID41>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE41>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME41>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME41>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME41>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID41>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE41>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME41>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME41>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Suppose CStr fails on a cell while this slot is being filled. The text logged by the
          ' Catch then has slots 0 to 41 filled, slot 42 at most partly filled and later slots
          ' still showing their placeholder names. The failing row is lngCounter + 42.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME42>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID42>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE42>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME42>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME42>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME42>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID42>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE42>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME42>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME42>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 43 in the third batch is row 143. After this block's five calls, 44 slots and 220
          ' slot Replace calls are done for the batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME43>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID43>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE43>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME43>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME43>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME43>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID43>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE43>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME43>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME43>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For 94 rows, the second batch covers rows 50 to 93 in slots 0 to 43. Slot 44 is its
          ' first NULL slot, and six NULL slots close the batch.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME44>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID44>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE44>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME44>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME44>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME44>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID44>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE44>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME44>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME44>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' For 45 rows this is the first NULL slot, and five slots, 45 to 49, stay NULL. With 195
          ' rows, the batch at 150 stops at the same point.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME45>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID45>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE45>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME45>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME45>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME45>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID45>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE45>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME45>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME45>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 46 is filled in the first batch only when the grid holds 47 rows or more. With 47
          ' rows, slots 47 to 49 are the only NULL ones.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME46>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID46>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE46>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME46>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME46>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME46>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID46>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE46>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME46>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME46>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' Slot 47 in the batch at 100 reads row 147. A grid of 148 rows fills it and leaves
          ' slots 48 and 49 NULL.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME47>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID47>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE47>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME47>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME47>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME47>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID47>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE47>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME47>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME47>>", "NULL")
          End If

          lngCounter2 = lngCounter2 + 1
          ' A grid of 99 rows ends its second batch at this slot, with row 98. Slot 49 is then the
          ' single NULL slot of the whole run.
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME48>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID48>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE48>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME48>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME48>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            QueryString = Replace(QueryString, "<<DATABASENAME48>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID48>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE48>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME48>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME48>>", "NULL")
          End If

          ' Slot 49 is the last one. The 50 blocks, the template's placeholders 0-49 and the For
          ' loop's Step 50 must all agree. With fewer blocks, rows would be skipped between
          ' batches. With a larger Step, rows would also be skipped. With a smaller Step, rows
          ' would be sent twice.
          lngCounter2 = lngCounter2 + 1
          If lngCounter2 <= grdSelected.Rows.Count - 1 Then
            QueryString = Replace(QueryString, "<<DATABASENAME49>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(1).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OBJECTID49>>", CStr(grdSelected.Rows.Item(lngCounter2).Cells(0).Value))
            QueryString = Replace(QueryString, "<<OBJECTTYPE49>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(2).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<OWNERNAME49>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(3).Value), "'", "''") & "'")
            QueryString = Replace(QueryString, "<<TABLENAME49>>", "N'" & Replace(CStr(grdSelected.Rows.Item(lngCounter2).Cells(4).Value), "'", "''") & "'")
          Else
            ' Every batch before the last is full, so this branch runs only in the last batch, and
            ' only when that batch has fewer than 50 rows. A grid whose size is a multiple of 50
            ' never reaches it.
            QueryString = Replace(QueryString, "<<DATABASENAME49>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTID49>>", "NULL")
            QueryString = Replace(QueryString, "<<OBJECTTYPE49>>", "NULL")
            QueryString = Replace(QueryString, "<<OWNERNAME49>>", "NULL")
            QueryString = Replace(QueryString, "<<TABLENAME49>>", "NULL")
          End If

          ' This is one round trip per batch. For example, 120 rows produce three insert
          ' statements after the delete, and 50 rows produce exactly one with no NULL slots.
          DataReader = gExecuteQueryAndReturnDataReader(0, QueryString, gconnRepository, False, 60)

          'Close the data reader
          If Not DataReader.IsClosed Then DataReader.Close()

        Next lngCounter
      End If

    Catch ex As Exception
      ' In a Visual Basic Catch block, Err.Description holds the message of the exception that was
      ' caught. The user sees the message, and the dialog stays open without returning OK.
      MsgBox("Unexpected Error - " & Err.Description, MsgBoxStyle.Critical)
      ' QueryString holds the statement being built or run when the failure happened. That is the
      ' delete text if the delete failed, or the current batch text, possibly only partly filled,
      ' if an insert failed.
      gLogError(Me.Name, QueryString)
      ' OK_Button's own DialogResult would still close the dialog with OK.
      DialogResult = System.Windows.Forms.DialogResult.None
      ' Exit Sub leaves before the lines after End Try, so the OK result below is never set after
      ' a failure. The Finally block still runs first and restores the cursor.
      Exit Sub

    Finally
      'Set the cursor to the default
      Me.Cursor = Cursors.Default
    End Try

    ' This runs after the Try block only when the delete and every insert batch succeeded.
    DialogResult = System.Windows.Forms.DialogResult.OK
    ' DialogResult is set to OK before Close, so a caller that opened the form with ShowDialog
    ' reads OK as the result. gboolSomethingOnFormChanged was already set to True at the start of
    ' the Try block.
    Me.Close()

  End Sub

#End Region

End Class
