' Reads a whole file into memory, hashes it with SHA-512 and returns the 64-byte digest as UTF-16
' text, not hex.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class ClassSHA512

    Public Function FileSHA512(ByVal SourceFile As String) As String
        'used to get SHA512 of the file content

        Dim contents() As Byte
        Using input As FileStream = New FileStream(SourceFile, FileMode.Open, FileAccess.Read)
            ReDim contents(input.Length - 1)
            input.Read(contents, 0, input.Length)
        End Using

        Dim shaM As New SHA512Managed
        Dim result As Byte() = shaM.ComputeHash(contents)

        Dim objUCSE As New UnicodeEncoding
        ' Each pair of digest bytes becomes one character, giving a 32-character string.
        Return objUCSE.GetString(result)

    End Function


End Class
