Imports System.Windows.Forms.DataGridView
Imports System.Collections.Generic

Public Class FormImportRules
    Dim conCurrent As OleDb.OleDbConnection
    Dim conImport As OleDb.OleDbConnection
    Dim theRule As RULE
    Dim lngDuplicates As Long
    Dim LogFile As ClassLogFile 'Logfile object
    Dim LoggingEnabled As Boolean 'If TRUE then write all logging information to log file

    ''' <summary>
    ''' LogFile is created only when ImportRules receives a log file name. Calls made while logging
    ''' is off return here without touching it.
    ''' </summary>
    Private Sub Log(ByVal Info As String)
        'Write information to (error) log file

        'Check whether logging is enabled
        If LoggingEnabled = False Then
            Exit Sub
        End If

        'Write information to errorlog on disk
        LogFile.AddLog("Import Rules: " & Info)
    End Sub

    Public Sub ImportRules(ByVal CurrentDB As String, ByVal ImportDB As String, Optional ByVal LogFileName As String = "")
        'Import rules from import database

        Dim cmdCurrent As OleDb.OleDbCommand
        Dim drCurrent As OleDb.OleDbDataReader
        Dim SQL As String
        Dim provider As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
        provider = provider & "Data Source="

        'Create logfile
        If LogFileName <> "" Then
            'Use logfile
            LogFile = New ClassLogFile(LogFileName)
            LoggingEnabled = True
        Else
            'Do NOT use logfile
            LoggingEnabled = False
        End If

        Log("Import database = " & ImportDB)

        'Connect to database
        conCurrent = New OleDb.OleDbConnection(provider & CurrentDB & ";")
        conImport = New OleDb.OleDbConnection(provider & ImportDB & ";")

        'Init progressbar
        With ProgressBarImport
            .Minimum = 0
            .Value = 0
        End With

        lngDuplicates = 0 'Set duplicate rules to zero

        'Get number of rules in import database
        SQL = "SELECT COUNT(ID) FROM Rules"
        'Try to connect to import database
        conImport.Open() 'Connect to database

        cmdCurrent = New OleDb.OleDbCommand(SQL, conImport)
        drCurrent = cmdCurrent.ExecuteReader

        'Set progressbar maximum
        If drCurrent.Read = False Then
            'No records!
            drCurrent.Close()
            conImport.Close() 'Close database
            Log("No records to import")
            MsgBox("Nothing to import!", MsgBoxStyle.Information, "Import failed")
            Exit Sub
        Else
            ' Maximum is the rule count. The read loop below adds 1 per row, so the two must agree
            ' or setting Value will throw.
            ProgressBarImport.Maximum = drCurrent.GetValue(0)
        End If

        drCurrent.Close()
        cmdCurrent.Dispose()

        Log("Retrieving rules from import table")
        'Get rules from import database
        SQL = "SELECT * FROM Rules"
        cmdCurrent = New OleDb.OleDbCommand(SQL, conImport)
        drCurrent = cmdCurrent.ExecuteReader

        'Start import
        ToggleProgressbar(True) 'Make progressbar visible and buttons hidden
        ' The form is shown modelessly so the progress bar is visible while rules are compared.
        ' Setting TopMost to True and then back to False brings it to the front once without
        ' leaving it always on top.
        Me.Show() 'Make sure form is visible
        Me.TopMost = True
        Me.Refresh() 'Force screen redraw
        Me.TopMost = False
        Me.BringToFront() 'Make sure form comes in front so format will not have to be redrawn

        conCurrent.Open() 'Connect to current database

        'Read records one by one
        Try
            With drCurrent
                Do While .Read
                    ' A rule that cannot be read or compared is logged and skipped; the others go on.
                    Try
                        With theRule
                            'Read all rules from import database
                            .id = drCurrent("ID")
                            .fromEmail = drCurrent("FromEmail")
                            .toEmail = drCurrent("ToEmail")
                            .SubjectContains = drCurrent("SubjectContains")
                            .BodyContains = drCurrent("BodyContains")
                            .StopProcessing = drCurrent("StopProcessing")
                            .IncomingRule = drCurrent("IncomingRule")
                            ' RuleName may be NULL in the import database. The other columns are read
                            ' without a NULL check.
                            If Not (drCurrent.IsDBNull(drCurrent.GetOrdinal("RuleName"))) Then
                                .Name = drCurrent("RuleName")
                            Else
                                .Name = ""
                            End If
                            .Priority = drCurrent("Priority")

                            'Get all actions for this rule
                            ReadRuleActions(theRule, True)

                            'Validate rule and do import if necessary
                            ValidateImportRule()
                        End With
                    Catch ex As Exception
                        Log(ex.Message)
                    End Try

                    ProgressBarImport.Value += 1
                    ProgressBarImport.Refresh()
                Loop
            End With
        Catch ex As Exception
            Log(ex.Message)
        End Try

        drCurrent.Close()

        'Close database
        conImport.Close()
        conCurrent.Close()

        TextBoxDuplicateRules.Text = lngDuplicates.ToString 'Show number of duplicate rules

        'Check if there are rules to import
        If DataGridViewNew.Rows.Count = 0 And DataGridViewConflicts.Rows.Count = 0 Then
            MsgBox("No new rules found.", MsgBoxStyle.Information, "Nothing to import")
            Me.Close() 'Close this form
            Exit Sub
        Else
            'Rules to import
            'Show results on screen
            ToggleProgressbar(False) 'Hide progressbar and make buttons visible
            Log("Duplicate rules: " & lngDuplicates.ToString)
            Log("New rules: " & DataGridViewNew.Rows.Count.ToString)
            Log("Conflicting rules: " & DataGridViewConflicts.Rows.Count.ToString)

            ' ShowDialog cannot be called on a form that is already visible, so the form is hidden
            ' first; its handle is made anew, or under Mono the dialog opens disabled. ShowDialog
            ' then blocks until the user imports or cancels.
            Me.Hide()
            Me.RecreateHandle()
            Me.ShowDialog()

        End If

    End Sub

    Private Function RulesAreIdentical(ByVal Rule1 As RULE, ByVal Rule2 As RULE) As Boolean
        'Return true if rules are identical
        Dim Identical As Boolean

        Identical = True

        'Test standard fields
        If Rule1.toEmail <> Rule2.toEmail Then Identical = False
        If Rule1.fromEmail <> Rule2.fromEmail Then Identical = False
        If Rule1.SubjectContains <> Rule2.SubjectContains Then Identical = False
        If Rule1.BodyContains <> Rule2.BodyContains Then Identical = False
        If Rule1.Name <> Rule2.Name Then Identical = False
        If Rule1.IncomingRule <> Rule2.IncomingRule Then Identical = False
        If Rule1.StopProcessing <> Rule2.StopProcessing Then Identical = False

        If Identical = False Then
            'Rules not identical so no need to check further
            Return False
        End If

        'Test rule actions
        If Rule1.Action.ActionCount <> Rule2.Action.ActionCount Then
            'Different number of actions means the rules are not identical
            Return False
        End If

        'Also check whether delete is set
        If Rule1.Action.Delete <> Rule2.Action.Delete Then
            'Different delete means the rules are not identical
            Return False
        End If

        'Check all individual actions
        Dim i As Long
        ' Actions are compared index by index, so the same actions stored in a different order
        ' count as different. Delete is compared once per rule because it is not an array.
        For i = 0 To Rule1.Action.ActionCount - 1
            If Rule1.Action.TargetFolder(i) <> Rule2.Action.TargetFolder(i) Then Identical = False
            If Rule1.Action.Copy(i) <> Rule2.Action.Copy(i) Then Identical = False
            If Rule1.Action.ChangeImportanceTo(i) <> Rule2.Action.ChangeImportanceTo(i) Then Identical = False
            If Rule1.Action.MarkAsRead(i) <> Rule2.Action.MarkAsRead(i) Then Identical = False
            If Rule1.Action.ForwardTo(i) <> Rule2.Action.ForwardTo(i) Then Identical = False
            If Rule1.Action.AutoReply(i) <> Rule2.Action.AutoReply(i) Then Identical = False

            If Identical = False Then
                Exit For
            End If
        Next

        Return Identical

    End Function

    Private Sub ReadRuleActions(ByRef ForRule As RULE, Optional ByVal FromImport As Boolean = False)
        'Read rule actions from current database or, if passed as true,
        'from import database (because same rule has different ID)

        Dim cmdCurrent As OleDb.OleDbCommand
        Dim drCurrent As OleDb.OleDbDataReader
        Dim strSQL
        Dim ca As RULEACTIONS 'Current rule action

        'Initialize rule actions
        ca = theRule.Action
        ca.ActionCount = 0
        ca.Delete = False
        ReDim ca.TargetFolder(0)
        ReDim ca.ForwardTo(0)
        ReDim ca.Copy(0)
        ReDim ca.MarkAsRead(0)
        ReDim ca.ChangeImportanceTo(0)
        ReDim ca.AutoReply(0)

        ' The rule ID is numeric and is written inline. FromImport chooses which connection is
        ' used, because the same rule has different IDs in the two databases.
        strSQL = "SELECT * from RuleActions WHERE RuleID=" & ForRule.id & ";"
        If FromImport = True Then
            'Read actions from import database
            cmdCurrent = New OleDb.OleDbCommand(strSQL, conImport)
        Else
            'Read actions from current database
            cmdCurrent = New OleDb.OleDbCommand(strSQL, conCurrent)
        End If

        drCurrent = cmdCurrent.ExecuteReader
        ' With no action rows the rule gets no actions.
        If drCurrent.HasRows = False Then
            ForRule.Action = ca
            drCurrent.Close()
            Exit Sub
        End If

        Do While drCurrent.Read
            'Resize arrays
            With ca
                ' From the second action on, every array grows to ActionCount + 1 elements. For
                ' example, with ActionCount = 2 the arrays become 0..2 and the third action goes
                ' into index 2.
                If .ActionCount > 0 Then
                    ReDim Preserve .TargetFolder(.ActionCount)
                    ReDim Preserve .ForwardTo(.ActionCount)
                    ReDim Preserve .Copy(.ActionCount)
                    ReDim Preserve .MarkAsRead(.ActionCount)
                    ReDim Preserve .ChangeImportanceTo(.ActionCount)
                    ReDim Preserve .AutoReply(.ActionCount)
                End If

                .TargetFolder(.ActionCount) = drCurrent("TargetFolder").ToString
                .ForwardTo(.ActionCount) = drCurrent("ForwardTo").ToString
                .Copy(.ActionCount) = drCurrent("Copy")
                .MarkAsRead(.ActionCount) = drCurrent("MarkAsRead")
                .ChangeImportanceTo(.ActionCount) = drCurrent("ChangeImportanceTo")
                .AutoReply(.ActionCount) = drCurrent("AutoReply").ToString
                .Delete = drCurrent("Delete")

                .ActionCount += 1
            End With
        Loop

        'Set actions on rule
        ForRule.Action = ca

        'Close datareader
        drCurrent.Close()

    End Sub


    Private Sub ToggleProgressbar(ByVal ShowProgressbar As Boolean)
        'Show or hide progressbar (TRUE = show, FALSE = hide)
        ProgressBarImport.Visible = ShowProgressbar
        ' The progress bar takes the same strip at the bottom of the form as the buttons and the
        ' duplicate count, so those are hidden while it shows.
        btnImport.Visible = Not ShowProgressbar
        btnCancel.Visible = Not ShowProgressbar
        LabelDupRules.Visible = Not ShowProgressbar
        TextBoxDuplicateRules.Visible = Not ShowProgressbar
    End Sub


    Private Sub ValidateImportRule()
        'Determine whether rule in import does already exist in current database
        Dim DoesResembleRule As Boolean
        Dim cmdCurrent As OleDb.OleDbCommand
        Dim drCurrent As OleDb.OleDbDataReader
        Dim SQL As String
        Dim ExistingRule As RULE
        Dim i As Long
        Dim strReplaceSQL As String, strActionSQL As String
        Dim intNewRow As Integer 'Row index of new row
        Dim lstActionValues As New List(Of Object()) 'Parameter values of each action statement
        Dim lstValues As List(Of Object())

        SQL = "SELECT * FROM Rules WHERE "
        SQL = SQL & "FromEmail=?"
        SQL = SQL & " AND ToEmail=?"
        SQL = SQL & " AND SubjectContains=?"
        SQL = SQL & " AND BodyContains=?"
        ' Boolean.ToString gives "True" or "False", which Jet accepts as boolean literals in SQL.
        SQL = SQL & " AND StopProcessing=" & theRule.StopProcessing.ToString
        SQL = SQL & " AND IncomingRule=" & theRule.IncomingRule.ToString
        SQL = SQL & ";"

        'Execute SQL query
        cmdCurrent = New OleDb.OleDbCommand(SQL, conCurrent)
        ' Appending "" turns a Nothing string into an empty string, so a text value is always
        ' bound.
        cmdCurrent.Parameters.AddWithValue("@FromEmail", theRule.fromEmail & "")
        cmdCurrent.Parameters.AddWithValue("@ToEmail", theRule.toEmail & "")
        cmdCurrent.Parameters.AddWithValue("@SubjectContains", theRule.SubjectContains & "")
        cmdCurrent.Parameters.AddWithValue("@BodyContains", theRule.BodyContains & "")
        drCurrent = cmdCurrent.ExecuteReader

        ' Only the first matching row is compared. RuleName and Priority are not part of the
        ' match, so a rule that differs only in name is reported as a conflict rather than as new.
        If drCurrent.HasRows = True Then
            'Show results
            drCurrent.Read()
            'Retrieve rule
            With ExistingRule
                .id = drCurrent("ID")
                .fromEmail = drCurrent("FromEmail")
                .toEmail = drCurrent("ToEmail")
                .SubjectContains = drCurrent("SubjectContains")
                .BodyContains = drCurrent("BodyContains")
                .IncomingRule = drCurrent("IncomingRule")
                .StopProcessing = drCurrent("StopProcessing")

                ' If reading RuleName fails, for example on a NULL value, the name becomes an
                ' empty string.
                Try
                    .Name = drCurrent("RuleName")
                Catch ex As Exception
                    .Name = ""
                End Try

                'Get all actions for this rule
                ReadRuleActions(ExistingRule, False)
            End With

            'Check if rules are identical
            If RulesAreIdentical(ExistingRule, theRule) = True Then
                'Rules are identical, so discard import
                drCurrent.Close()
                cmdCurrent.Dispose()

                lngDuplicates += 1
                Exit Sub
            Else
                'Record with same database properties but different actions
                'Ask user whether to keep new rules or existing
                DoesResembleRule = True
            End If

        End If

        'Update details in datagrid
        drCurrent.Close()
        cmdCurrent.Dispose()

        strReplaceSQL = ""
        'Create SQL statement that replaces outdated actions
        For i = 0 To theRule.Action.ActionCount - 1
            strReplaceSQL = strReplaceSQL & "INSERT INTO RuleActions (RuleID, Copy, TargetFolder, ForwardTo, [Delete], MarkAsRead, ChangeImportanceTo, AutoReply) "
            strReplaceSQL = strReplaceSQL & " VALUES ("
            ' [#RuleID#] is a placeholder. For a new rule it is filled at import time with the ID
            ' of the newly inserted Rules row. For a conflict it is replaced below, when the grid
            ' row is built.
            strReplaceSQL = strReplaceSQL & "[#RuleID#], "
            strReplaceSQL = strReplaceSQL & theRule.Action.Copy(i).ToString & ", "
            strReplaceSQL = strReplaceSQL & "?, "
            strReplaceSQL = strReplaceSQL & "?, "
            strReplaceSQL = strReplaceSQL & theRule.Action.Delete.ToString & ", "
            strReplaceSQL = strReplaceSQL & theRule.Action.MarkAsRead(i).ToString & ", "
            strReplaceSQL = strReplaceSQL & "?, "
            strReplaceSQL = strReplaceSQL & "?); "
            ' Four values per action, in the order of the "?" above: TargetFolder, ForwardTo,
            ' ChangeImportanceTo, AutoReply. Copy, Delete and MarkAsRead are written inline as
            ' True/False.
            lstActionValues.Add(New Object() {theRule.Action.TargetFolder(i), _
                                              theRule.Action.ForwardTo(i), _
                                              theRule.Action.ChangeImportanceTo(i), _
                                              theRule.Action.AutoReply(i)})
        Next

        'Enter to replace SQL query
        strActionSQL = strReplaceSQL

        'Replace SQL command to also update rule details
        strReplaceSQL = "DELETE FROM RuleActions WHERE RuleID=" & ExistingRule.id.ToString & "; "
        strReplaceSQL = strReplaceSQL & strActionSQL

        If DoesResembleRule = True Then
            'Rule fields are identical to rule in current database but actions are different.
            'Let user decide what to do
            With DataGridViewConflicts
                intNewRow = .Rows.Add

                With .Rows(intNewRow)
                    .Cells("NewRuleDescription").Value = RuleDescription(theRule)
                    .Cells("ExistingRuleDescription").Value = RuleDescription(ExistingRule)
                    .Cells("SQLImport").Value = strActionSQL.Replace("[#RuleID#]", ExistingRule.id.ToString)
                    .Cells("SQLImport").Tag = lstActionValues
                    .Cells("SQLReplace").Value = strReplaceSQL.Replace("[#RuleID#]", ExistingRule.id.ToString)
                    lstValues = New List(Of Object())
                    ' The DELETE is statement 0 of the replace SQL. This empty entry keeps the
                    ' action value arrays aligned with statements 1..n.
                    lstValues.Add(New Object() {}) 'DELETE statement has no parameters
                    lstValues.AddRange(lstActionValues)
                    .Cells("SQLReplace").Tag = lstValues
                    .Cells("Skip").Value = True
                    .Cells("Overwrite").Value = False
                    .Cells("Import").Value = False
                End With
            End With
        Else
            'Rule is not identical to another record in the current database
            'Build SQL to insert into current database
            SQL = "INSERT INTO Rules (FromEmail, ToEmail, SubjectContains, BodyContains, IncomingRule, StopProcessing, RuleName, Priority, GroupID)"
            SQL = SQL & " VALUES (?, "
            SQL = SQL & "?, "
            SQL = SQL & "?, "
            SQL = SQL & "?, "
            SQL = SQL & theRule.IncomingRule & ", "
            SQL = SQL & theRule.StopProcessing & ", "
            SQL = SQL & "?,"
            ' Imported rules always go into GroupID 0.
            SQL = SQL & theRule.Priority.ToString & ", 0); "
            lstValues = New List(Of Object())
            ' Statement 0 is the Rules insert. These five values follow its "?" order: FromEmail,
            ' ToEmail, SubjectContains, BodyContains, RuleName.
            lstValues.Add(New Object() {theRule.fromEmail & "", _
                                        theRule.toEmail & "", _
                                        theRule.SubjectContains & "", _
                                        theRule.BodyContains & "", _
                                        theRule.Name})
            lstValues.AddRange(lstActionValues)

            'Add rule actions
            SQL = SQL & strActionSQL

            'Add to list of new rules
            With DataGridViewNew
                intNewRow = .Rows.Add

                With .Rows(intNewRow)
                    .Cells("NewRuleInfo").Value = RuleDescription(theRule)
                    .Cells("SQL").Value = SQL
                    .Cells("SQL").Tag = lstValues
                    .Cells("ImportNew").Value = True
                End With
            End With
        End If

    End Sub

    Private Function RuleDescription(ByVal ForRule As RULE) As String
        'Show rule text in format that user can understand
        Dim strRule As String
        Dim i As Long, strActions As String, strAction As String

        'Load general info
        If ForRule.IncomingRule = True Then
            strRule = "As message arrives "
        Else
            strRule = "When message is sent "
        End If

        strActions = ""
        If ForRule.fromEmail <> "" Then
            strActions = strActions & "from " & ForRule.fromEmail
        End If
        If ForRule.toEmail <> "" Then
            If strActions.Length > 0 Then strActions = strActions & ", "
            strActions = strActions & "to " & ForRule.toEmail
        End If
        If ForRule.SubjectContains <> "" Then
            If strActions.Length > 0 Then strActions = strActions & ", "
            strActions = strActions & "subject contains " & ForRule.SubjectContains
        End If
        If ForRule.BodyContains <> "" Then
            If strActions.Length > 0 Then strActions = strActions & ", "
            strActions = strActions & "body contains " & ForRule.BodyContains
        End If

        strRule = strRule & strActions & vbCrLf & " "
        'Load actions
        If ForRule.Action.ActionCount > 0 Then
            For i = 0 To ForRule.Action.ActionCount - 1
                strAction = ""
                If ForRule.Action.TargetFolder(i) <> "" Then
                    If ForRule.Action.Copy(i) = True Then
                        strAction = "copy to "
                    Else
                        strAction = "move to "
                    End If
                    strAction = strAction & ForRule.Action.TargetFolder(i)
                End If

                If ForRule.Action.ForwardTo(i) <> "" Then
                    If strAction.Length > 0 Then strAction = strAction & ", "

                    strAction = strAction & "forward to " & ForRule.Action.ForwardTo(i)
                End If

                If ForRule.Action.AutoReply(i) <> "" Then
                    If strAction.Length > 0 Then strAction = strAction & ", "
                    strAction = strAction & "autoreply"
                End If

                If ForRule.Action.MarkAsRead(i) = True Then
                    If strAction.Length > 0 Then strAction = strAction & ", "
                    strAction = strAction & "mark as read"
                End If

                If ForRule.Action.ChangeImportanceTo(i) <> "" Then
                    If strAction.Length > 0 Then strAction = strAction & ", "
                    ' Only H, N and L (in either case) add an importance text. Any other value
                    ' adds only the ", " separator.
                    Select Case ForRule.Action.ChangeImportanceTo(i)
                        Case "H", "h"
                            strAction = strAction & "change to HIGH importance"
                        Case "N", "n"
                            strAction = strAction & "change to NORMAL importance"
                        Case "L", "l"
                            strAction = strAction & "change to LOW importance"
                    End Select
                End If

                If strAction <> "" Then
                    'Carriage return/line feed to separate actions
                    strAction = strAction & vbCrLf
                End If

                strRule = strRule & strAction
            Next
        End If
        If ForRule.StopProcessing = True Then strRule = strRule & " then stop"

        RuleDescription = strRule
    End Function

    ''' <summary>
    ''' Returns the text after the last "\". For example, "Mailbox\Inbox\Work" gives "Work", and a
    ''' path ending in "\" gives "".
    ''' </summary>
    Private Function FolderName(ByVal FullFolderPath As String) As String
        'Return the name of the folder, without path
        Try
            If FullFolderPath.Contains("\") = False Then
                'No \ found so this is exchange server
                FolderName = FullFolderPath
            Else
                FolderName = FullFolderPath.Substring(FullFolderPath.LastIndexOf("\") + 1)
            End If
        Catch
            FolderName = FullFolderPath
        End Try

    End Function

    Private Sub DataGridViewNew_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewNew.CellContentClick
        'When clicked on rule, show details in textbox
        Dim dcType As DataGridViewColumn

        Try
            If e.RowIndex > -1 Then
                'Retrieve column
                dcType = DataGridViewNew.Columns(e.ColumnIndex)
                ' Only text cells fill the description box. Clicks on the check box column are
                ' ignored here.
                If dcType.CellType.FullName = "System.Windows.Forms.DataGridViewTextBoxCell" Then
                    'Show rule information
                    Me.TextBoxRuleFocus.Text = DataGridViewNew.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                End If
            End If
        Catch ex As System.Exception
            Log(ex.Message)
        End Try

    End Sub

    Private Sub DataGridViewConflicts_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewConflicts.CellContentClick
        'When clicked on rule, show details in textbox
        Dim iCell As DataGridViewCell
        Dim dcType As DataGridViewColumn

        Try
            If e.RowIndex > -1 Then
                'Retrieve column
                dcType = DataGridViewConflicts.Columns(e.ColumnIndex)
                Select Case dcType.CellType.FullName
                    Case "System.Windows.Forms.DataGridViewTextBoxCell"
                        'Show rule information
                        Me.TextBoxRuleFocus.Text = DataGridViewConflicts.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString

                    ' Clearing the other check boxes keeps Skip, Replace and Combine mutually
                    ' exclusive. If the user unchecks the clicked box, none is set, and
                    ' ImportRules then runs nothing for that row, the same as Skip.
                    Case "System.Windows.Forms.DataGridViewCheckBoxCell"
                        'If we have selected a checkbox, only select one checkbox on that row
                        For Each iCell In DataGridViewConflicts.Rows(e.RowIndex).Cells
                            If iCell.ColumnIndex <> e.ColumnIndex Then
                                If iCell.OwningColumn.CellType.FullName = "System.Windows.Forms.DataGridViewCheckBoxCell" Then
                                    iCell.Value = False
                                End If
                            End If
                        Next
                End Select
            End If
        Catch ex As System.Exception
            Log(ex.Message)
        End Try

    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        'Import rules
        ImportRules()
        Me.Close()
    End Sub

    Private Sub ImportRules()
        'Automatically import rules without conflicts
        'Import rules in conflict
        Dim drRule As DataGridViewRow
        Dim strSQL As String
        Dim intImport As Integer

        'Init progressbar
        ProgressBarImport.Value = 0
        ' Every row advances the bar once, whether or not it is imported, so the maximum is the
        ' total of both grids.
        ProgressBarImport.Maximum = DataGridViewNew.Rows.Count + DataGridViewConflicts.Rows.Count

        ToggleProgressbar(True) 'Close buttons and make progressbar visible

        conCurrent.Open() 'Connect to database

        'Import new rules
        Log("Importing new rules")
        For Each drRule In DataGridViewNew.Rows
            Try
                If CBool(drRule.Cells("ImportNew").Value) Then
                    strSQL = drRule.Cells("SQL").Value
                    ' Only new rules add to the count. The conflict results are not counted.
                    intImport += ExecuteMultiSQLStatement(strSQL, conCurrent, CType(drRule.Cells("SQL").Tag, List(Of Object())))
                End If
            Catch ex As Exception
                Log(ex.Message)
            End Try

            ProgressBarImport.Value += 1
            ProgressBarImport.Refresh()
        Next
        Log(intImport.ToString & " new rules imported")

        'Import conflicting rules
        Log("Processing conflicting rules")
        For Each drRule In DataGridViewConflicts.Rows
            Try
                ' Replace is tested before Combine, so if both were ever set, only the replace SQL
                ' would run.
                If CBool(drRule.Cells("Overwrite").Value) Then
                    'Overwrite existing rule
                    strSQL = drRule.Cells("SQLReplace").Value
                    ExecuteMultiSQLStatement(strSQL, conCurrent, CType(drRule.Cells("SQLReplace").Tag, List(Of Object())))
                ElseIf CBool(drRule.Cells("Import").Value) Then
                    'Import conflicting rules
                    strSQL = drRule.Cells("SQLImport").Value
                    ExecuteMultiSQLStatement(strSQL, conCurrent, CType(drRule.Cells("SQLImport").Tag, List(Of Object())))
                End If
            Catch ex As Exception
                Log(ex.Message)
            End Try

            ProgressBarImport.Value += 1
            ProgressBarImport.Refresh()
        Next

        'Close database
        conCurrent.Close()

    End Sub

    ''' <summary>
    ''' With no list, or an index past its end, no parameters are bound, so that statement must
    ''' contain no "?".
    ''' </summary>
    Private Sub AddStatementValues(ByVal cmd As OleDb.OleDbCommand, ByVal Values As List(Of Object()), ByVal Index As Integer)
        'Bind the parameter values that belong to the statement at Index
        If Values Is Nothing OrElse Index >= Values.Count Then Exit Sub
        For Each Value As Object In Values(Index)
            cmd.Parameters.AddWithValue("?", Value)
        Next
    End Sub

    Private Function ExecuteMultiSQLStatement(ByVal SQL As String, ByVal conn As OleDb.OleDbConnection) As Integer
        'Run SQL statement on database.
        'Passed SQL statement can have multiple statements, separated by ;
        Return ExecuteMultiSQLStatement(SQL, conn, Nothing)
    End Function

    ''' <summary>
    ''' Splits SQL on ";" and runs each piece in turn. Values(n) holds the parameters of the n-th
    ''' statement, so its list must have exactly one entry per statement, in order. Only numeric and
    ''' boolean literals are written inline, so text values containing ";" cannot break the split.
    ''' </summary>
    Private Function ExecuteMultiSQLStatement(ByVal SQL As String, ByVal conn As OleDb.OleDbConnection, ByVal Values As List(Of Object())) As Integer
        'Run SQL statement on database.
        'Passed SQL statement can have multiple statements, separated by ;
        'Values holds the parameter values of each statement, in order

        Dim i As Integer, lngNewID As Long, intRecordsAffected As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim SQLcurrent As String
        Dim intStatement As Integer = 0

        Dim prevpos As Integer = 0
        i = SQL.IndexOf(";")
        ' A semicolon at index 0, or none at all, takes the single-statement path. All SQL built
        ' in ValidateImportRule ends with ";", so it always takes the loop. Any text after the
        ' last ";" is ignored.
        If i > 0 Then
            'Multiple SQL statements
            Do While i > 0
                'Read SQL command (including the semicolon at the end)
                SQLcurrent = SQL.Substring(prevpos, i - prevpos + 1).Trim

                'Replace RuleID (for inserted actions)
                If (prevpos > 0) And (lngNewID > 0) Then SQLcurrent = SQLcurrent.Replace("[#RuleID#]", lngNewID.ToString)

                'Try to execute SQL command
                cmd = New OleDb.OleDbCommand(SQLcurrent, conn)
                ' OLE DB binds "?" markers by position, not by name, so the order of the values in
                ' each array must match the order of the "?" in the statement.
                AddStatementValues(cmd, Values, intStatement)

                'Execute SQL statement
                Try
                    If intRecordsAffected > -1 Then
                        'Return value from first query only
                        intRecordsAffected = cmd.ExecuteNonQuery
                    Else
                        'Return value is ignored
                        cmd.ExecuteNonQuery()
                    End If
                Catch ex As Exception
                    Log(ex.Message & ": " & SQLcurrent)
                    ' Later statements that need the ID of a row the first statement failed to add are not run.
                    If prevpos = 0 And SQL.Contains("[#RuleID#]") Then Exit Do
                End Try

                ' The ID of the row added by the first statement is read with @@identity on the
                ' same connection, straight after that statement and before any other insert.
                ' Later statements then use it in place of the [#RuleID#] placeholder.
                If prevpos = 0 Then
                    'Get most recently entered record ID for new RULE record 
                    'and replace empty ID in Actions table
                    Try
                        SQLcurrent = "SELECT @@identity AS ID;"
                        cmd.Dispose()
                        cmd = New OleDb.OleDbCommand(SQLcurrent, conn)
                        Dim dr As OleDb.OleDbDataReader
                        dr = cmd.ExecuteReader

                        If dr.HasRows = True Then
                            dr.Read()
                            lngNewID = dr("ID")
                        End If
                        dr.Close()
                    Catch ex As Exception
                        Log(ex.Message)
                    End Try
                End If

                cmd.Dispose()

                prevpos = i + 1
                i = SQL.IndexOf(";", prevpos)
                intStatement += 1
            Loop

            ExecuteMultiSQLStatement = intRecordsAffected
        Else
            'Single SQL Statement
            Try
                cmd = New OleDb.OleDbCommand(SQL, conn)
                AddStatementValues(cmd, Values, 0)
                ExecuteMultiSQLStatement = cmd.ExecuteNonQuery
                cmd.Dispose()
            Catch ex As Exception
                Log(ex.Message & ": " & SQL)
            End Try
        End If
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close() 'Close form
    End Sub
End Class
