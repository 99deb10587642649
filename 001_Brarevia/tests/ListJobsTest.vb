''' <summary>
''' Previews a 150-item ListBox from Host.ListOf and checks that it takes more than one page, and
''' that Host.ShowPages returns the same count as PrinterSettings.MaximumPage.
''' </summary>
Public Class ListJobsTest

    <Fact>
    Public Sub PreviewOfAListBoxPagesItsItems()
        Host.Run(
            Sub()
                Dim list As ListBox = Host.ListOf(150)
                Using host As New Host(list)
                    Assert.True(host.Preview.DocumentPreview(list))
                    Dim pages As Integer = host.Preview.PrinterSettings.MaximumPage
                    Assert.True(pages > 1)
                    Assert.Equal(pages, host.ShowPages())
                End Using
            End Sub)
    End Sub

End Class
