Public Class OPOSXMLView
    ''' <summary>
    ''' Shows the statistics XML that Form1's RetrieveStatistics button has just saved.
    ''' </summary>
    Private Sub OPOSXMLView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = System.IO.File.ReadAllText(System.IO.Path.GetTempPath & "OPOSStatisticsSample.xml")
    End Sub
End Class
