''' <summary>
''' Help > About: the program's title, version and edition.
''' </summary>
Public Class frmAbout

    ''' <summary>
    ''' The labels are filled on Load from the assembly's information, so any text set in the
    ''' designer is replaced each time the form opens.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
        lblEdition.Text = GSTRAPPLICATIONEDITION & " Edition"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
