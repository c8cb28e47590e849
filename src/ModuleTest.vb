Module ModuleTest

    ''' <summary>
    ''' Given the current rules database and the import database (and optionally a log file) on the
    ''' command line, opens the Import Rules dialog; otherwise only constructs ClassSHA512.
    ''' </summary>
    Sub Main()
        Dim objSHA As New ClassSHA512
        Dim args = My.Application.CommandLineArgs
        If args.Count >= 2 Then
            TestImport(args(0), args(1), If(args.Count > 2, args(2), ""))
        End If
    End Sub

    Sub TestImport(ByVal strSource As String, ByVal strTarget As String, ByVal strLogFile As String)
        Dim objImport As New FormImportRules

        objImport.ImportRules(strSource, strTarget, strLogFile)

    End Sub

    Sub TestLog()

        Dim objLogTest As New ClassLogFile("e:\test.log")

        objLogTest.AddLog("Hello")

    End Sub


End Module
