''' <summary>
''' Renders a 10-item ListBox through Host.PagePixels under different PrintPreview text and margin
''' settings. The first test checks that %date%, %page% and %total% are replaced, by comparing
''' pixels with pages whose texts were written out literally. The second finds the top of the first
''' item row and checks how a header, a top page number and margins move it down.
''' </summary>
Public Class PageTextsTest

    <Fact>
    Public Sub HeaderFooterAndPageNumberTextsHaveTheirKeywordsReplaced()
        Host.Run(
            Sub()
                Dim today As String = FormatDateTime(Now, DateFormat.ShortDate)
                ' Ten items fit on one page, so "%page%/%total%" must draw exactly as "1/1", and
                ' %date% as today's short date.
                Assert.Equal(Pages(Sub(preview) SetTexts(preview, "From " & today, "Printed " & today, "P 1/1")),
                             Pages(Sub(preview) SetTexts(preview, "From %date%", "Printed %date%", "P %page%/%total%")))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheHeaderATopPageNumberAndTheMarginsMoveTheFirstRowDown()
        Host.Run(
            Sub()
                Dim plain As Integer = FirstRowTop(Nothing)
                ' Together with the 100-margin case below (100 + 10), this shows the first row
                ' sits 10 pixels below the top margin.
                Assert.Equal(45 + 10, plain)
                Dim header As Integer = FirstRowTop(Sub(preview) preview.PageHeaderText = "Header")
                Assert.InRange(header, plain + 8, plain + 30)
                ' A page number placed at the top right must push the row down exactly as far as a
                ' header does.
                Assert.Equal(header, FirstRowTop(
                    Sub(preview)
                        preview.PageNumberText = "Page %page%"
                        preview.PageNumberLocation = PrintPreview.PageNumberPositionEnum.pnpTopRight
                    End Sub))
                Assert.Equal(100 + 10, FirstRowTop(Sub(preview) preview.PageMargins = New Margins(100, 100, 100, 100)))
            End Sub)
    End Sub

    Private Shared Sub SetTexts(ByVal preview As PrintPreview, ByVal header As String, ByVal footer As String, ByVal pageNumber As String)
        preview.PageHeaderText = header
        preview.PageFooterText = footer
        preview.PageNumberText = pageNumber
    End Sub

    Private Shared Function Pages(ByVal setup As Action(Of PrintPreview)) As Integer()()
        Dim list As ListBox = Host.ListOf(10)
        Return Host.PagePixels(list, setup:=setup)
    End Function

    ''' <summary>The top of the first item row drawn on the first page of a ListBox preview.</summary>
    Private Shared Function FirstRowTop(ByVal setup As Action(Of PrintPreview)) As Integer
        Dim page As Integer() = Pages(setup)(0)
        Dim y As Integer = 0
        ' Treats the pixels as rows 827 wide and walks down column x 120 until the first non-white
        ' pixel.
        While page(y * 827 + 120) = Color.White.ToArgb()
            y += 1
        End While
        Return y
    End Function

End Class
