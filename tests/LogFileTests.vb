''' <summary>
''' ClassLogFile is checked in a fresh temporary folder for each test: every entry becomes a line
''' made of a timestamp, three spaces and the text. A maximum size makes the next entry rename the
''' old file to a name ending in a timestamp and start a new file. A ListBox passed in also receives
''' each entry, and AddErrorLog appends the current Err description and number, then clears Err.
''' </summary>
Public Class LogFileTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly logName As String = Path.Combine(folder, "test.log")

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub AddLogCreatesTheFileAndAppendsDatedLines()
        Dim log As New RalriTia.ClassLogFile(logName)
        log.AddLog("first")
        log.AddLog("second")

        Dim lines = File.ReadAllLines(logName)
        Assert.Equal(2, lines.Length)
        Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d   first$", lines(0))
        Assert.EndsWith("   second", lines(1))
    End Sub

    <Fact>
    Public Sub AddLogPastMaxSizeRenamesTheOldFileAndStartsAFreshOne()
        Dim log As New RalriTia.ClassLogFile(logName, 10)
        ' This first line is a 19-character timestamp, 3 spaces and 9 characters, 31 in all, past
        ' the 10 allowed, so the next entry starts a new file.
        log.AddLog("old entry")
        log.AddLog("new entry")

        Dim lines = File.ReadAllLines(logName)
        Assert.Single(lines)
        Assert.EndsWith("   new entry", lines(0))
        Dim renamed = Directory.GetFiles(folder, "test ending *")
        Assert.Single(renamed)
        Assert.Matches("^test ending \d\d-\d\d-\d\d \d\d\.\d\d\.\d\d\.log$", Path.GetFileName(renamed(0)))
        Assert.EndsWith("   old entry", File.ReadAllText(renamed(0)).TrimEnd())
    End Sub

    <Fact>
    Public Sub AddLogWithAListBoxAlsoAddsTheEntryToIt()
        Dim list As New System.Windows.Forms.ListBox()
        Dim log As New RalriTia.ClassLogFile(logName, 0, list)
        log.AddLog("shown")

        Assert.Single(list.Items)
        Assert.EndsWith("  shown", list.Items(0).ToString)
        Assert.EndsWith("   shown", File.ReadAllText(logName).TrimEnd())
    End Sub

    <Fact>
    Public Sub AddErrorLogWritesTheCurrentErrorAndClearsIt()
        Dim log As New RalriTia.ClassLogFile(logName)
        Try
            Err.Raise(53, , "File not found")
        Catch
            log.AddErrorLog("Failed: ")
        End Try

        Assert.EndsWith("   Failed: File not found (53)", File.ReadAllText(logName).TrimEnd())
        ' Zero shows that AddErrorLog cleared the error after writing it.
        Assert.Equal(0, Err.Number)
    End Sub

End Class
