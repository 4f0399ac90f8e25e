Public NotInheritable Class frmAbout

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty assembly title leaves the designer placeholder "productname" in place.
        If My.Application.Info.Title <> "" Then
            Me.lblProd.Text = My.Application.Info.Title
        End If

        'Initialize all of the text displayed on the About Box.
        Me.lblVersion.Text = String.Format("Version {0}.{1}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Me.lblCopyright.Text = My.Application.Info.Copyright


        Me.lblDesc.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs)

        Me.Close()
    End Sub

    Private Sub lllUsbIcons_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lllUsbIcons.LinkClicked
        ' Shows the link in the visited color before the browser is launched.
        lllUsbIcons.LinkVisited = True
        OpenLink("https://www.flaticon.com/free-icons/usb")
    End Sub

    ''' <summary>
    ''' Hands the address to the system's browser: on Windows through the shell, elsewhere through
    ''' xdg-open, since Mono's shell execute there does not open addresses.
    ''' </summary>
    Private Sub OpenLink(address As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", address)
        Else
            System.Diagnostics.Process.Start(address)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub lllOtherIcons_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lllOtherIcons.LinkClicked
        lllOtherIcons.LinkVisited = True
        OpenLink("https://icons8.com")
    End Sub

    Private Sub btnUELA_Click(sender As Object, e As EventArgs) Handles btnUELA.Click
        Dim myLicense As New frmSla()
        myLicense.CloseButtonOnly = True
        ' Passing Me makes this form the owner, and the call blocks until the license dialog
        ' closes.
        myLicense.ShowDialog(Me)
        myLicense.Dispose()
    End Sub
End Class
