''' <summary>
''' The licence check runs once per process, so its tests run this program in a process of its
''' own: Tests.exe licence ANSWER [NAME USER KEY] previews a ListBox twice, answers each notice
''' (ok, web or mail) and prints what it saw.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        If args.Length > 3 Then
            License.LicenseName = args(2)
            License.LicenseUser = args(3)
            License.LicenseKey = args(4)
        End If
        Host.OnNotice =
            Sub(notice)
                Console.WriteLine("notice " & notice.Controls("LabVersion").Text)
                Dim answer As Control = notice.Controls(If(args(1) = "web", "LabWeb", If(args(1) = "mail", "LabMail", "ButOK")))
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(answer, {EventArgs.Empty})
                Console.WriteLine("closed " & Not notice.Visible)
            End Sub
        Host.Run(
            Sub()
                Using host As Host = Host.OfList(10)
                    Console.WriteLine("previewed " & host.Preview.DocumentPreview(host.Controls.OfType(Of ListBox)().Single()))
                End Using
            End Sub)
    End Sub

End Module
