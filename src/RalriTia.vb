''' <summary>
''' RULE holds a mail rule's matching text (sender, recipient, subject, body), its priority, group
''' and flags, and embeds a RULEACTIONS whose arrays, alongside ActionCount and a single Delete
''' flag, describe what the rule does.
''' </summary>
Public Structure RULE
    Dim id As Long
    Dim Name As String
    Dim Priority As Long
    Dim fromEmail As String
    Dim toEmail As String
    Dim SubjectContains As String
    Dim BodyContains As String
    Dim IncomingRule As Boolean
    Dim StopProcessing As Boolean
    Dim GroupID As Long
    Dim Action As RULEACTIONS
End Structure
Public Structure RULEACTIONS
    Dim id() As Long
    Dim ActionCount As Long

    Dim [Copy]() As Boolean
    Dim TargetFolder() As String

    Dim ForwardTo() As String

    Dim Delete As Boolean

    Dim MarkAsRead() As Boolean
    Dim ChangeImportanceTo() As String
    Dim AutoReply() As String
End Structure
