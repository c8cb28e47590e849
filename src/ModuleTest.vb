Module ModuleTest

    ''' <summary>
    ''' Only constructs ClassSHA512; TestImport and TestLog are never called from here.
    ''' </summary>
    Sub Main()
        Dim objSHA As New ClassSHA512
    End Sub

    Sub TestImport()
        Dim objImport As New FormImportRules
        Dim strSource As String
        Dim strTarget As String

        strSource = "C:\Documents and Settings\QuabeNor\Application Data\Rules Manager\Outlook\Rules.mdb"
        strTarget = "S:\TEMP\Rul8EE.tmp\Rules.mdb"

        ' Shown during the import and hidden after; ShowDialog then blocks until the user closes
        ' it.
        objImport.Show()
        objImport.ImportRules(strSource, strTarget, "")
        objImport.Hide()

        objImport.ShowDialog()

    End Sub

    Sub TestLog()

        Dim objLogTest As New ClassLogFile("e:\test.log")

        objLogTest.AddLog("Hello")

    End Sub


End Module
