Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objSetting As MSSetting = MSSetting.getMSSetting()

        ' strReleaseID is the program's title once start-up has set it.
        If strReleaseID <> "" Then
            lblTitle.Text = strReleaseID
        End If
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
        ' Release number and date come from Setting/MSSettingsDetail.xml.
        lblRelease.Text = "Release " & objSetting.releaseVersion & ", " & objSetting.releaseDate
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Also shown without ShowDialog (LaunchAbout), where DialogResult alone would not close it.
        Me.Close()
    End Sub
End Class
