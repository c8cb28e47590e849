Imports System.Windows.Forms

REM this class will add entries to a log file
REM this class can also add entries to a listbox

Public Class ClassLogFile

    Private strLogFile As String
    Private lngMaxLogSize As Long

    Private blnLogNetworkName As Boolean            'Set to True to enable logging of ComputerName

    ' Variables to allow addition of log entries to a ListBox.
    Private blnListBoxEnabled As Boolean            'Set to true if control is given 
    Private oListBox As ListBox

    'constructor
    Public Sub New(ByVal LogFile As String)

        strLogFile = LogFile
        blnLogNetworkName = False

        REM set New log file to a default of 1 Megabyte
        lngMaxLogSize = 1048576

        'disable add to ListBox
        blnListBoxEnabled = False

    End Sub

    'constructor
    Public Sub New(ByVal LogFile As String, ByVal MaxSize As Long)

        'call main constructor
        Me.New(LogFile)

        'assign new log file size
        lngMaxLogSize = MaxSize

    End Sub

    'constructor
    Public Sub New(ByVal LogFile As String, ByVal MaxSize As Long, ByVal ListBox As ListBox)

        'call main constructor
        Me.New(LogFile, MaxSize)

        oListBox = ListBox
        blnListBoxEnabled = True

    End Sub

    ''' <summary>
    ''' Every step swallows its own errors, so AddLog never throws, and a failure in one step does
    ''' not stop the later ones.
    ''' </summary>
    Public Sub AddLog(ByVal LogEntry As String)

        Dim objFileInfo As IO.FileInfo
        Dim objFSO As New Scripting.FileSystemObject
        Dim objLogFileTextStream As Scripting.TextStream
        Dim strBackupLogfilename As String

        'clear entry
        Dim strLogEntryText As String = ""

        ' If building the text fails, whatever part was already built is still written below.
        Try 'to add Computername to LogEntry

            If blnLogNetworkName Then
                strLogEntryText = ComputerName()
                REM pad name to length of 15 characters
                If Len(strLogEntryText) < 15 Then
                    ' Pads short names to 15 characters, so a 3-letter name gains 12 spaces; names
                    ' of 15 or more stay unchanged.
                    strLogEntryText = strLogEntryText & Space(15 - Len(strLogEntryText))
                End If
            End If

            'add date and time
            strLogEntryText = strLogEntryText & Format(Now(), "dd/MM/yyyy HH:mm:ss")

            'add log entry
            strLogEntryText = strLogEntryText & "   " & LogEntry
        Catch
        End Try

        ' Checks size before writing, so the entry goes into a fresh file after a rename; a
        ' MaxSize of zero or less turns renaming off.
        Try 'to double check the size of the log file being used

            objFileInfo = New IO.FileInfo(strLogFile)

            'create new log entry if this log file is larger than 1 Mega
            If lngMaxLogSize > 0 And objFileInfo.Length > lngMaxLogSize Then
                strBackupLogfilename = IO.Path.Combine(objFileInfo.DirectoryName, IO.Path.GetFileNameWithoutExtension(objFileInfo.Name) & " ending " & Format(Now(), "dd-MM-yy HH.mm.ss") & objFileInfo.Extension)
                objFileInfo.MoveTo(strBackupLogfilename)
            End If

        Catch ex As Exception
            REM oops - something went wrong but do nothing 
        End Try

        Try 'to add entry to log file
            ' True creates the file when it is missing; 0 opens it as ASCII text.
            objLogFileTextStream = objFSO.OpenTextFile(strLogFile, Scripting.IOMode.ForAppending, True, 0)
            objLogFileTextStream.WriteLine(strLogEntryText)
            objLogFileTextStream.Close()
        Catch
        End Try

        ' Reads the clock again and leaves out the computer name, so this line can differ from the
        ' file entry.
        If blnListBoxEnabled Then
            Try
                REM add entry to listbox if this has been enabled
                oListBox.Items.Add(Format(Now(), "dd/MM/yyyy HH:mm:ss") & "  " & LogEntry)
            Catch
            End Try
        End If

    End Sub

    REM this routine will log any error condition into error.log
    Public Sub AddErrorLog(Optional ByVal StartsWith As String = "", Optional ByVal ClearError As Boolean = True)

        Try
            AddLog(StartsWith & Err.Description & " (" & Err.Number.ToString & ")")
            ' The error is cleared only after it has been logged.
            If ClearError Then Err.Clear()
        Catch
        End Try

    End Sub

    Private Function ComputerName() As String

        ComputerName = System.Environment.MachineName

    End Function

End Class
