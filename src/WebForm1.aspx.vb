Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents butError As System.Web.UI.WebControls.Button

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub butError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butError.Click
        'Throw an error
        Throw New System.IO.FileNotFoundException
    End Sub

    Private Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Error
        ' When tracing is off, the browser check and warning are skipped.
        If Trace.IsEnabled Then
            Dim strBrowser As String
            If Request.Browser.AOL Then
                'The request comes from an AOL browser
                strBrowser = "AOL Browser"
            Else
                'Any other browser
                strBrowser = "Non-AOL Browser"
            End If

            ' Trace.Warn writes in red in the trace output and includes the exception's details.
            Trace.Warn("Error", strBrowser, Server.GetLastError)
        End If

        ' Clearing the error before redirecting keeps it from reaching Application_Error or the
        ' default error page. The redirect runs whether or not tracing is on.
        Server.ClearError()
        'Send them to the trace page.
        Response.Redirect("Trace.aspx")
    End Sub

End Class
