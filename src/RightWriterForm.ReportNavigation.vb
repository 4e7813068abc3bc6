' Routes every navigation in RightWriteBrowser: a ShowSummary link shows SummaryTemplate in
' ResultsBrowser, outside web links open in the default program, local text and isRwaFile files
' load into the input tab, and test.htm, about:blank and other local pages load in place.
Imports System.IO

Partial Public Class RightWriterForm

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents ResultsBrowser As System.Windows.Forms.WebBrowser

#End Region

    ' Application pseudo-constants
    Private ReadOnly SummaryTemplate As String
    Private ResultsGenerated As Boolean

    Private Sub RightWriteBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles RightWriteBrowser.Navigating
        ' Reset on every navigation, including ones cancelled below.
        ResultsGenerated = False

        If e.Url.ToString().Contains("#ShowSummary") Then
            e.Cancel = True
            Try
                ResultsBrowser.Navigate(SummaryTemplate)
            Catch anOutOfRangeException As ArgumentOutOfRangeException
                MessageBox.Show(anOutOfRangeException.Message)
            End Try
        ElseIf Not (e.Url.ToString().Contains("test.htm") Or e.Url.ToString().Contains("about:blank") Or e.Url.Scheme = "file") Then
            Try
                ' Every other scheme is cancelled, but only http and https are passed on, so a
                ' link such as mailto is dropped without notice.
                e.Cancel = True
                If e.Url.Scheme = Uri.UriSchemeHttp Or e.Url.Scheme = Uri.UriSchemeHttps Then
                    Process.Start(e.Url.AbsoluteUri)
                End If
            Catch ex As Exception
                UpdateStatus(ex.Message)
            End Try
        ElseIf e.Url.Scheme = "file" And isTextFile(e.Url.PathAndQuery) Then
            ' Replaces the input box with the file's plain text.
            TextToAnalyzeRTB.LoadFile(e.Url.LocalPath, RichTextBoxStreamType.PlainText)
            e.Cancel = True
            ReportTabControl.SelectedTab = InputPage
        ElseIf e.Url.Scheme = "file" And isRwaFile(e.Url.PathAndQuery) Then
            ClearScreen()
            OpenSavedAnalysisFile(e.Url.LocalPath, sender, Nothing)
            e.Cancel = True
            ReportTabControl.SelectedTab = InputPage
        Else
            ' Reached by test.htm, about:blank and file URLs that neither check accepts.
            e.Cancel = False
        End If
    End Sub


End Class
