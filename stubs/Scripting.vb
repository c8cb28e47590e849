' Stand-in for the COM Scripting Runtime (scrrun.dll), which this machine does not have.
' Only what ClassLogFile calls: FileSystemObject.OpenTextFile for appending, TextStream.WriteLine
' and Close, written over System.IO.
Imports System.IO
Imports System.Text

Namespace Scripting

    Public Enum IOMode
        ForAppending = 8
    End Enum

    Public Class FileSystemObject

        ''' <summary>
        ''' Opens FileName to append to it, creating it when it is missing and Create is True.
        ''' Format 0 is ASCII text, the only one called.
        ''' </summary>
        Public Function OpenTextFile(ByVal FileName As String, ByVal IOMode As IOMode, ByVal Create As Boolean, ByVal Format As Integer) As TextStream
            Dim mode As FileMode = If(Create, FileMode.Append, FileMode.Open)
            Dim stream As New FileStream(FileName, mode, FileAccess.Write)
            stream.Seek(0, SeekOrigin.End)
            Return New TextStream(New StreamWriter(stream, Encoding.ASCII))
        End Function

    End Class

    Public Class TextStream

        Private writer As StreamWriter

        Friend Sub New(ByVal Writer As StreamWriter)
            Me.writer = Writer
            Me.writer.NewLine = vbCrLf
        End Sub

        Public Sub WriteLine(ByVal Text As String)
            writer.WriteLine(Text)
        End Sub

        Public Sub Close()
            writer.Close()
        End Sub

    End Class

End Namespace
