''' <summary>
''' Shows a web page in an embedded browser and titles the window with the page title once it has
''' loaded. F5 reloads the page completely, and Escape closes the form from the browser but only
''' hides it from the form itself.
''' </summary>
Public Class frmInfo

    Private Sub frmInfo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            Me.Hide()
        End If
    End Sub

    WriteOnly Property File() As String
        Set(value As String)
            ' A relative or malformed string makes the Uri constructor throw, so File needs a full
            ' absolute address.
            Dim address As New Uri(value, UriKind.Absolute)
            Me.Text = "Info"
            wbr.Url = address
            Me.Focus()
        End Set
    End Property

    Private Sub frmInfo_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If e.KeyCode = Keys.F5 Then
            wbr.Refresh(WebBrowserRefreshOption.Completely)
        End If
    End Sub

    Private Sub wbr_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles wbr.DocumentCompleted
        Me.Text = "Info - " & wbr.DocumentTitle
    End Sub

    Private Sub wbr_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles wbr.Navigating
        ' Links ending in '.local', ignoring case, are offered to Model.Navigate; the browser
        ' skips them only when that call returns True.
        If StrComp(Microsoft.VisualBasic.Right(e.Url.OriginalString, 6), ".local", CompareMethod.Text) = 0 Then
            If Model.Navigate(e.Url.OriginalString) Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub wbr_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles wbr.PreviewKeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        If e.KeyCode = Keys.F5 Then
            wbr.Refresh(WebBrowserRefreshOption.Completely)
        End If
    End Sub

End Class
