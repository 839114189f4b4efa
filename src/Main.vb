Imports System.Net.Mail

Module Main

    Sub Main()
        Try
            ' Structure of CommandLine args:
            ' CommandLineArgs = 4 ("program", "addresses", "subject", "body")
            Dim CommandLineArgs() As String = Environment.GetCommandLineArgs

            ' GetCommandLineArgs includes the program path, so exactly three user arguments are
            ' needed; any other count exits without sending or showing anything.
            If CommandLineArgs.Length = 4 Then
                Dim str As String, DecodedPass As String

                Dim m As New MailMessage
                m.From = New MailAddress("system.no-reply@mailer.example", "Mailer System (No Reply)")
                m.Subject = CommandLineArgs(2)
                m.Body = CommandLineArgs(3)
                m.IsBodyHtml = True

                ' Commas and semicolons may be mixed. An empty entry, such as from a trailing
                ' separator, makes Add throw, which ends in the message box.
                For Each str In CommandLineArgs(1).Split(","c)
                    For Each address As String In str.Trim.Split(";"c)
                        m.To.Add(address.Trim)
                    Next
                Next

                str = "ENCODED_PASSWORD"
                DecodedPass = "PASSWORD_PREFIX"
                ' Letters swap case and other characters are kept, e.g. "aB1" appends "Ab1".
                For i As Integer = 0 To str.Length - 1
                    If Char.IsLower(str(i)) Then
                        DecodedPass &= Char.ToUpper(str(i))
                    ElseIf Char.IsUpper(str(i)) Then
                        DecodedPass &= Char.ToLower(str(i))
                    Else
                        DecodedPass &= str(i)
                    End If
                Next

                Using cl As New SmtpClient("mail.mailer.example", 587)
                    cl.EnableSsl = True
                    cl.DeliveryMethod = SmtpDeliveryMethod.Network
                    cl.UseDefaultCredentials = False
                    ' The sender address is also the login name.
                    cl.Credentials = New System.Net.NetworkCredential(m.From.Address, DecodedPass)
                    cl.Send(m)
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

End Module
