Imports Xunit

' Starts the built ZenteRix.exe under mono, as a user does, and reads what smtp4dev printed.
Public Class MainTests

    Private Shared ReadOnly Root As String = AppContext.BaseDirectory & "../../../.."

    Private Shared Function Start(ParamArray args() As String) As Process
        Return Process.Start("mono", args.Prepend(Root & "/src/bin/Debug/net48/ZenteRix.exe"))
    End Function

    ' The mails smtp4dev took with this subject, after up to five seconds.
    Private Shared Function Received(subject As String) As String()
        Dim found() As String = {}
        For i As Integer = 1 To 50
            found = IO.File.ReadAllText(Root & "/.tools/smtp4dev.log").Split("--- BEGIN").
                Where(Function(m) m.Contains("Subject: " & subject & vbCrLf)).ToArray()
            If found.Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return found
    End Function

    <Fact>
    Public Sub SendsOneHtmlMailToEveryAddress()
        Dim subject As String = Guid.NewGuid().ToString()
        Assert.True(Start(" a@x.example , b@y.example;c@z.example", subject, "<b>Hi</b>").WaitForExit(30000))
        Dim mail As String = Assert.Single(Received(subject))
        Assert.Contains("From: ""Mailer System (No Reply)"" <system.no-reply@mailer.example>", mail)
        Assert.Contains("To: a@x.example, b@y.example, c@z.example" & vbCrLf, mail)
        Assert.Contains("Content-Type: text/html;", mail)
        Assert.Contains(vbCrLf & vbCrLf & "<b>Hi</b>" & vbLf & "--- END", mail)
    End Sub

    <Fact>
    Public Sub EmptyEntrySendsNothingAndShowsTheError()
        Dim subject As String = Guid.NewGuid().ToString()
        Dim p As Process = Start("a@x.example,", subject, "body")
        Dim exited As Boolean = p.WaitForExit(10000)
        p.Kill()
        Assert.False(exited)
        Assert.Empty(Received(subject))
    End Sub

    <Fact>
    Public Sub OtherArgumentCountsExitAtOnce()
        Dim subject As String = Guid.NewGuid().ToString()
        Assert.True(Start("a@x.example", subject).WaitForExit(30000))
        Assert.Empty(Received(subject))
    End Sub

End Class
