' Shows an about box that reports the executing assembly's file version and sizes itself around
' its OK button. Clicking the web or mail label closes the dialog first, then hands that link to
' OpenLink, which starts it as a process and ignores any launch failure.
Namespace AppDialogs
Partial Friend Class AboutDialog

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Close()
    End Sub

    Private Sub AboutDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabVersion.Text = "Version: " & GetFileVersion()
        ' Size comes from the OK button's position plus a 20-pixel margin, and the height also
        ' adds the caption bar: a button bottom of 120 with a 23-pixel caption gives 163.
        Me.Width = OkButton.Right + 20
        Me.Height = OkButton.Bottom + SystemInformation.CaptionHeight + 20
    End Sub

    Private Sub LabWeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabWeb.Click
        Close()
        Me.OpenLink("http://www.company.example")
    End Sub

    Private Sub LabMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabMail.Click
        Close()
        Me.OpenLink("mailto:service@company.example")
    End Sub

    Private Sub OpenLink(ByVal target As String)
        Dim proc As Process = Nothing
        Try
            proc = New Process
            proc.StartInfo.FileName = target
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            proc.Start()
            Return
        Catch ex As Exception
            ' A failed launch is swallowed, so a bad link only closes the dialog.
            Return
        Finally
            If proc IsNot Nothing Then
                ' Close releases this component's handle to the started process without ending
                ' that process.
                proc.Close()
                proc.Dispose()
                proc = Nothing
            End If
        End Try
    End Sub

    Private Function GetFileVersion() As String
        Dim version As String
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim attr As Attribute = Nothing
        Try
            ' This default is returned when no file-version attribute exists or reflection throws.
            version = "0.0.0.0"
            ' The first matching attribute wins, and the loop exits there.
            For Each attr In asm.GetCustomAttributes(False)
                If TypeOf attr Is System.Reflection.AssemblyFileVersionAttribute Then
                    version = CType(attr, System.Reflection.AssemblyFileVersionAttribute).Version
                    Exit For
                End If
            Next
        Catch ex As Exception
            version = "0.0.0.0"
        Finally
            If attr IsNot Nothing Then
                attr = Nothing
            End If
        End Try
        Return version
    End Function

End Class
End Namespace
