Imports System.Reflection
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

''' <summary>
''' Drives the Import Rules dialog as the program opens it: a timer ticks inside the dialog's own
''' loop, reads the grids and clicks as a user would.
''' </summary>
Public Class FormImportRulesTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own random folder, which
    ''' Dispose deletes with all it holds.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The .mdb names are only file names: Execute creates and fills these files as SQLite
    ''' databases.
    ''' </summary>
    Private ReadOnly currentDB As String = Path.Combine(folder, "current.mdb")
    Private ReadOnly importDB As String = Path.Combine(folder, "import.mdb")
    Private ReadOnly logName As String = Path.Combine(folder, "import.log")

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Both databases get the same schema from Rules.sql, copied beside the test assembly.
        Dim schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rules.sql"))
        ' The current database holds four rules, each with a single move action; CurrentActions
        ' orders these rows by RuleID, then ID.
        Execute(currentDB, schema &
            "INSERT INTO Rules (ID, RuleName, FromEmail, IncomingRule, StopProcessing) VALUES " &
            "(1, 'Dup', 'dup@x.com', 1, 0), (2, 'News', 'news@list.org', 1, 1), (3, 'Promo', 'promo@shop.com', 1, 0), (4, 'Keep', 'keep@x.com', 1, 0);" &
            "INSERT INTO RuleActions (RuleID, TargetFolder) VALUES (1, 'Inbox\Dup'), (2, 'Inbox\News'), (3, 'Inbox\Promo'), (4, 'Inbox\Keep');")
        ' Against the current rules: Dup matches rule 1 with the same action, News and Promo
        ' differ in their actions, Keep differs only in [Delete], Bad has a NULL SubjectContains,
        ' Boss and Quiet are new, Boss has two action rows and Quiet none.
        Execute(importDB, schema &
            "INSERT INTO Rules (ID, RuleName, FromEmail, SubjectContains, IncomingRule, StopProcessing) VALUES " &
            "(10, 'Dup', 'dup@x.com', '', 1, 0), (11, 'News', 'news@list.org', '', 1, 1), (12, 'Promo', 'promo@shop.com', '', 1, 0), (13, 'Bad', 'bad@x.com', NULL, 1, 0), " &
            "(14, 'Boss', 'boss@x.com', 'urgent', 1, 1), (15, 'Quiet', 'quiet@x.com', '', 1, 0), (16, 'Keep', 'keep@x.com', '', 1, 0);" &
            "INSERT INTO RuleActions (RuleID, Copy, TargetFolder, ForwardTo, [Delete], MarkAsRead, ChangeImportanceTo) VALUES " &
            "(10, 0, 'Inbox\Dup', '', 0, 0, ''), (11, 1, 'Archive\News', '', 0, 1, ''), (12, 0, 'Inbox\Promo', 'promo@home.org', 0, 0, ''), (16, 0, 'Inbox\Keep', '', 1, 0, ''), " &
            "(14, 0, 'Inbox\Boss', '', 1, 0, 'H'), (14, 0, '', 'me@home.org', 1, 0, '');")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the log and any renamed log the test left.
        Directory.Delete(folder, True)
    End Sub

    Private Shared Function Execute(ByVal Database As String, ByVal SQL As String) As String
        ' Runs SQL and gives back its rows, columns joined by "|" and rows by ";".
        Dim rows As New List(Of String)
        ' Without FailIfMissing the connection creates the file when it is missing, which is how
        ' the constructor makes both databases.
        Using connection As New SqliteConnection("Data Source=" & Database)
            connection.Open()
            Using reader = New SqliteCommand(SQL, connection).ExecuteReader()
                While reader.Read()
                    ' VB sizes arrays by upper bound, so this holds FieldCount values.
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    ' Values are joined through ToString, so a NULL column shows as nothing
                    ' between two bars.
                    rows.Add(String.Join("|", values))
                End While
            End Using
        End Using
        ' A script that returns no rows, such as the seeding inserts, gives an empty string.
        Return String.Join(";", rows)
    End Function

    Private Sub RunDialog(ByVal UserActs As Action(Of FormImportRules))
        ' ImportRules blocks in ShowDialog; the timer acts once the dialog is up.
        Dim form As New FormImportRules
        ' A Windows Forms timer ticks on the UI thread, so it runs inside the message loop of the
        ' modal dialog.
        Dim timer As New Timer With {.Interval = 50}
        Dim failure As Exception = Nothing
        AddHandler timer.Tick, Sub()
                                   ' Ticks that come before ShowDialog has made the form modal are
                                   ' ignored.
                                   If Not form.Modal Then Return
                                   ' Stopped before UserActs runs, so that clicks which pump
                                   ' messages cannot start UserActs a second time.
                                   timer.Stop()
                                   Try
                                       UserActs(form)
                                   Catch ex As Exception
                                       ' An exception thrown inside Tick would be lost in the
                                       ' message loop: it is kept, and the form is closed so that
                                       ' ShowDialog returns.
                                       failure = ex
                                       form.Close()
                                   End Try
                               End Sub
        timer.Start()
        form.ImportRules(currentDB, importDB, logName)
        timer.Dispose()
        ' Failures in the dialog surface here, once ImportRules has returned, as the inner
        ' exception.
        If failure IsNot Nothing Then Throw New Exception("In the dialog", failure)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal Form As Form, ByVal Name As String) As T
        ' Searches nested controls too; a name that is not found throws at index 0.
        Return CType(Form.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Sub ClickCell(ByVal Grid As DataGridView, ByVal Column As String, ByVal Row As Integer)
        ' What a click on the cell's content raises.
        Dim onClick = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Invoking the protected method raises the grid's CellContentClick handlers without a
        ' mouse; it does not toggle a check box, so callers set the value first.
        onClick.Invoke(Grid, New Object() {New DataGridViewCellEventArgs(Grid.Columns(Column).Index, Row)})
    End Sub

    Private Function CurrentActions() As String
        ' A snapshot of every action row, compared before and after a dialog run.
        Return Execute(currentDB, "SELECT RuleID, Copy, TargetFolder, ForwardTo, [Delete], MarkAsRead, ChangeImportanceTo FROM RuleActions ORDER BY RuleID, ID")
    End Function

    <Fact>
    Public Sub TheProgramGivenTwoDatabasesAndALogOpensTheDialog()
        ' Each path is quoted, so spaces in the temporary folder survive as single arguments.
        Dim program = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RalriTia.exe") & """ """ & currentDB & """ """ & importDB & """ """ & logName & """")
        Try
            Dim waited = Stopwatch.StartNew()
            ' Polls until the program has logged the conflict count that it finds on opening.
            Do Until File.Exists(logName) AndAlso File.ReadAllText(logName).Contains("Conflicting rules: 3")
                ' Fails after 30 seconds, or at once if the program has already exited.
                Assert.True(waited.Elapsed.TotalSeconds < 30 AndAlso Not program.HasExited, "The dialog did not open")
                Threading.Thread.Sleep(200)
            Loop
            Assert.Contains("Import database = " & importDB, File.ReadAllText(logName))
        Finally
            ' The dialog waits for a user, so the process is killed, and then waited for before
            ' Dispose deletes the folder.
            If Not program.HasExited Then program.Kill()
            program.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub ImportRulesListsNewConflictingAndDuplicateRulesAndCancelWritesNothing()
        Dim newRules As New List(Of String), conflicts As New List(Of String), duplicates As String = ""
        Dim actionsBefore = CurrentActions()

        ' Values are only gathered inside the dialog; the asserts run after it closes, so a
        ' failing assert cannot leave it open.
        RunDialog(Sub(form)
                      For Each row As DataGridViewRow In Find(Of DataGridView)(form, "DataGridViewNew").Rows
                          newRules.Add(row.Cells("NewRuleInfo").Value & "|" & row.Cells("ImportNew").Value)
                      Next
                      For Each row As DataGridViewRow In Find(Of DataGridView)(form, "DataGridViewConflicts").Rows
                          conflicts.Add(row.Cells("NewRuleDescription").Value & "|" & row.Cells("ExistingRuleDescription").Value & "|" & row.Cells("Skip").Value)
                      Next
                      duplicates = Find(Of TextBox)(form, "TextBoxDuplicateRules").Text
                      Find(Of Button)(form, "btnCancel").PerformClick()
                  End Sub)

        ' Boss and Quiet are listed with ImportNew ticked; Quiet has no actions, so its
        ' description is the trigger line followed by a space.
        Assert.Equal({"As message arrives from boss@x.com, subject contains urgent" & vbCrLf & " move to Inbox\Boss, change to HIGH importance" & vbCrLf & "forward to me@home.org" & vbCrLf & " then stop|True",
                      "As message arrives from quiet@x.com" & vbCrLf & " |True"}, newRules)
        Assert.Equal(3, conflicts.Count)
        ' Each conflict row shows the imported rule first and the existing one second, with Skip
        ' ticked.
        Assert.Equal("As message arrives from news@list.org" & vbCrLf & " copy to Archive\News, mark as read" & vbCrLf & " then stop|" &
                     "As message arrives from news@list.org" & vbCrLf & " move to Inbox\News" & vbCrLf & " then stop|True", conflicts(0))
        Assert.Equal("1", duplicates)
        Dim log = File.ReadAllText(logName)
        Assert.Contains("Duplicate rules: 1", log)
        ' The import database has 7 rules: 1 duplicate, 2 new and 3 conflicting make 6, and the
        ' remaining one, Bad with its NULL subject, is the one logged with this error.
        Assert.Contains("Import Rules: Conversion from type 'DBNull' to type 'String' is not valid.", log)
        Assert.Contains("New rules: 2", log)
        Assert.Contains("Conflicting rules: 3", log)
        ' After Cancel the database still holds 4 rules with unchanged actions.
        Assert.Equal("4", Execute(currentDB, "SELECT COUNT(*) FROM Rules"))
        Assert.Equal(actionsBefore, CurrentActions())
    End Sub

    <Fact>
    Public Sub ClickingARuleShowsItsDescriptionAndTickingAConflictBoxClearsTheOthers()
        Dim shown As String = "", afterReplace As String = "", afterCombine As String = ""

        RunDialog(Sub(form)
                      Dim newGrid = Find(Of DataGridView)(form, "DataGridViewNew")
                      Dim conflictGrid = Find(Of DataGridView)(form, "DataGridViewConflicts")
                      ' Row 1 of the new-rules grid is Quiet, the second new rule.
                      ClickCell(newGrid, "NewRuleInfo", 1)
                      shown = Find(Of TextBox)(form, "TextBoxRuleFocus").Text
                      Dim row = conflictGrid.Rows(0)
                      row.Cells("Overwrite").Value = True
                      ' Ticking Overwrite clears Skip and Import in the same row.
                      ClickCell(conflictGrid, "Overwrite", 0)
                      afterReplace = row.Cells("Skip").Value & "|" & row.Cells("Overwrite").Value & "|" & row.Cells("Import").Value
                      row.Cells("Import").Value = True
                      ' Ticking Import clears Overwrite, so at most one of the three boxes stays
                      ' ticked.
                      ClickCell(conflictGrid, "Import", 0)
                      afterCombine = row.Cells("Skip").Value & "|" & row.Cells("Overwrite").Value & "|" & row.Cells("Import").Value
                      Find(Of Button)(form, "btnCancel").PerformClick()
                  End Sub)

        Assert.Equal("As message arrives from quiet@x.com" & vbCrLf & " ", shown)
        Assert.Equal("False|True|False", afterReplace)
        Assert.Equal("False|False|True", afterCombine)
    End Sub

    <Fact>
    Public Sub ImportWritesTickedNewRulesAndReplacesOrCombinesTheExistingRulesActions()
        RunDialog(Sub(form)
                      Dim conflicts = Find(Of DataGridView)(form, "DataGridViewConflicts").Rows
                      ' Row 0 (News) is set to replace its actions, row 1 (Promo) to combine them;
                      ' row 2 keeps Skip.
                      conflicts(0).Cells("Skip").Value = False
                      conflicts(0).Cells("Overwrite").Value = True
                      conflicts(1).Cells("Skip").Value = False
                      conflicts(1).Cells("Import").Value = True
                      Find(Of Button)(form, "btnImport").PerformClick()
                  End Sub)

        ' New rules get IDs 5 and 6, after the current database's highest ID, 4, in the order Boss
        ' then Quiet.
        Assert.Equal("5|Boss|boss@x.com|urgent|True|True;6|Quiet|quiet@x.com||True|False",
                     Execute(currentDB, "SELECT ID, RuleName, FromEmail, SubjectContains, IncomingRule, StopProcessing FROM Rules WHERE ID > 4"))
        ' News now has only the imported copy action, Promo keeps its old row and gains the
        ' forwarding row, skipped Keep and duplicate Dup are unchanged, and both of Boss's rows
        ' move to ID 5.
        Assert.Equal("1|False|Inbox\Dup||False|False|;" &
                     "2|True|Archive\News||False|True|;" &
                     "3|False|Inbox\Promo||False|False|;3|False|Inbox\Promo|promo@home.org|False|False|;" &
                     "4|False|Inbox\Keep||False|False|;" &
                     "5|False|Inbox\Boss||True|False|H;5|False||me@home.org|True|False|", CurrentActions())
    End Sub

End Class
