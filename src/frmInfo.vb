''' <summary>
''' On load, shows the program name and version on two lines.
''' </summary>
Public Class frmInfo

    Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblInfo.Text = "DH Calculator ICAC" & vbCrLf & "Version " & Application.ProductVersion
    End Sub

End Class
